' Shared definitions for master screens. They cover enums for output type, Excel column format,
' log kind, usage filter and update kind, plus structures for category rows, input-check messages,
' list-output columns and value/name pairs for combo boxes. The lookup functions scan a list of
' value/name pairs from index 0 and stop at the first match. When nothing matches they return an
' empty string, -1 or Nothing.
Option Strict Off
Option Explicit On

Imports System.Data.SqlTypes
Imports FarPoint.Win.Spread
Imports GrapeCity.Win.Editors


Public Module MstDef

    '/////////////////////////////////////////////////////////////////////////////////////////
    '
    '   定義(enum,const)
    '
    '/////////////////////////////////////////////////////////////////////////////////////////

#Region "enum定義"

    '出力形式
    Public Enum defMstOutListType
        Excel
        Text
    End Enum


    'エクセル出力データ型
    Public Enum defMstListExcelFormat
        xlGeneral = 1 ' &H1
        ''' <summary>
        ''' gtypMstListKoumoku.Initialize defaults a column to xlGeneral.
        ''' </summary>
        xlText = 2 '&H2
    End Enum

    '修正処理時ログDB登録種別
    Public Enum defLogFl
        Add             '新規登録
        UpdBefore       '更新前
        UpdAfter        '更新後
        Del             '削除
    End Enum

#End Region

    Public Enum defFindSiyoKbn

        All = -1                  '全データ
        SiyoOff = 0  '使用無効データ
        SiyoOn = 1    '使用有効データ
        SiyoOnTeisi = 2   '使用有効データ（一時停止中）

    End Enum


    '更新種別
    Public Enum defKousin
        ''' <summary>
        ''' Uses the same numbers as CLS_D41_Nsk.enmKouSiji: Del -1, Skip 0, Add 1, Upd 2.
        ''' </summary>
        Del = -1
        Skip = 0    '無変更
        Add = 1
        Upd = 2
    End Enum

    '処理結果
    Public Enum defCom
        Err_Normal = 0
    End Enum

#Region "structure 内の定数定義"

#End Region

#Region "戻り構造体定義"

#End Region

#Region "検索条件構造体定義"

#End Region


#Region "シートアイテム構造体定義"

    '区分マスター構造体
    Public Structure gtypBnr
        Dim KBN As String
        Dim CD As String
        Dim NM As String
        Dim NM2 As String
        Dim TRK_YMD As String
        Dim MNT_YMD As String
        Dim INPMAN As String
        Dim INPMAN_RM As String
        Dim CNTER As Integer
        Dim KousinSiji As defKousin
        ''' <summary>
        ''' Strings become empty, CNTER becomes -1 and KousinSiji becomes Skip.
        ''' </summary>
        Sub Initialize()

            KBN = ""
            CD = ""
            NM = ""
            NM2 = ""
            TRK_YMD = ""
            MNT_YMD = ""
            INPMAN = ""
            INPMAN_RM = ""
            CNTER = -1
            KousinSiji = defKousin.Skip

        End Sub
    End Structure

#End Region

    '入力ﾁｪｯｸされた内容の集約
    Public Structure gtypMstErrCheck
        Dim Koumoku As String   '項目名
        Dim ErrMsg As String   'エラーMSG
        ''' <summary>
        ''' Fills both fields in one call, so an error entry can be built and added to a list in two
        ''' statements.
        ''' </summary>
        Sub SetValue(ByVal PI_Koumoku As String, ByVal PI_ErrMsg As String)
            Koumoku = PI_Koumoku
            ErrMsg = PI_ErrMsg
        End Sub

    End Structure


#Region "マスター一覧抽出画面の定義"

    '出力項目定義
    Public Structure gtypMstListKoumoku

        Dim JpnColNm As String          '日本語列名
        Dim SqlColNm As String          '抽出SQL中の列名/更新用項目名
        Dim XlsDataType As defMstListExcelFormat    'Excelデータ型
        Dim SyosuKeta As Integer        '小数点桁数
        Dim FormatStr As String         '変換書式文字列
        Dim checked As Boolean            '出力選択(チェックオン/オフ)
        ''' <summary>
        ''' Each column starts unchecked, as text-free general format with 0 decimal places.
        ''' </summary>
        Sub Initialize()
            JpnColNm = ""
            SqlColNm = ""
            XlsDataType = defMstListExcelFormat.xlGeneral
            SyosuKeta = 0
            FormatStr = ""
            checked = False
        End Sub

    End Structure


#End Region

#Region "コンボボックスリスト構造体"
    Public Structure gtypValList

        Dim value As String
        Dim nm As String

    End Structure

#End Region

    ''' <summary>
    ''' With duplicate values, the earliest entry wins. An empty return can mean either no match or
    ''' a match whose name is empty.
    ''' </summary>
    Public Function GetValListNm(ByRef PI_List As List(Of gtypValList), ByVal PI_Val As String) As String
        Dim ii As Integer

        For ii = 0 To PI_List.Count - 1
            If PI_List(ii).value = PI_Val Then
                Return PI_List(ii).nm
            End If
        Next

        Return ""

    End Function


    ''' <summary>
    ''' The integer is compared after CStr, so 5 matches "5" but not "05".
    ''' </summary>
    Public Function GetValListNm(ByRef PI_List As List(Of gtypValList), ByVal PI_Val As Integer) As String
        Dim ii As Integer

        For ii = 0 To PI_List.Count - 1
            If PI_List(ii).value = CStr(PI_Val) Then
                Return PI_List(ii).nm
            End If
        Next

        Return ""

    End Function

    ''' <summary>
    ''' Only the search value is trimmed, so " 5 " finds "5", but a list value of " 5" is never
    ''' found.
    ''' </summary>
    Public Function GetValListIdx(ByRef PI_List As List(Of gtypValList), ByVal PI_Val As String) As Integer
        Dim ii As Integer

        For ii = 0 To PI_List.Count - 1
            If PI_List(ii).value = Trim(PI_Val) Then
                Return ii
            End If
        Next

        Return -1

    End Function


    Public Function GetValListItem(ByRef PI_List As List(Of gtypValList), ByVal PI_Val As String) As gtypValList
        Dim ii As Integer

        For ii = 0 To PI_List.Count - 1
            If PI_List(ii).value = PI_Val Then
                Return PI_List(ii)
            End If
        Next

        ' Because gtypValList is a structure, Nothing here returns a default instance whose value
        ' and nm are Nothing, not a null reference.
        Return Nothing

    End Function

    ''' <summary>
    ''' Returns the list entry at the same position as the combo's selected index, so the list must
    ''' hold the same items in the same order as the combo. A missing combo, no selection or an
    ''' index past the list's end all give an empty string.
    ''' </summary>
    Public Function GetComboListVal(ByRef PI_List As List(Of gtypValList), ByVal PI_Combo As GcComboBox) As String

        If PI_Combo Is Nothing Then
            Return ""
        End If

        If PI_Combo.SelectedIndex = -1 Then
            Return ""
        End If

        If PI_Combo.SelectedIndex >= PI_List.Count Then
            Return ""
        End If

        Return PI_List(PI_Combo.SelectedIndex).value

    End Function

End Module
