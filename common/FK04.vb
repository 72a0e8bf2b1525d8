Imports System.Data.SqlClient
Imports AdvanceSoftware.VBReport8

''' <summary>コンボの共通処理（マスタからの一覧作成、キーでの選択）とプリンタ一覧</summary>
Public Module FK04

    ''' <summary>事業所コンボ（表示：略名、キー：事業所コード）。PI_AddBlank なら先頭に空の行（全事業所）。</summary>
    Public Function FK04_SetCombo_Jigyou(ByVal PI_AddBlank As Boolean, ByRef PO_ErrMsg As String, ByVal ParamArray PI_Combos As Object()) As Integer
        ' Every combo loader goes through SetCombo, which reads the result columns by the names CD
        ' (key) and NM (display text), so a new query must keep both aliases and may use only the
        ' @KAISYA_CD parameter that SetCombo binds.
        Return SetCombo("SELECT JIGYOU_CD AS CD, JIGYOU_RM AS NM FROM M20_JIGYOUSYO WHERE KAISYA_CD = @KAISYA_CD ORDER BY JIGYOU_CD",
                        "事業所", PI_AddBlank, PO_ErrMsg, PI_Combos)
    End Function

    ''' <summary>敬称コンボ：得意先・仕入先に登録されている敬称</summary>
    Public Function FK04_SetCombo_Keisyo(ByVal PI_AddBlank As Boolean, ByRef PO_ErrMsg As String, ByVal ParamArray PI_Combos As Object()) As Integer
        ' UNION removes duplicates, so an honorific held by both a customer and a supplier appears
        ' once; ORDER BY CD sorts the combined result, and because CD and NM hold the same value,
        ' key and text are both the honorific.
        Return SetCombo("SELECT KEISYO_NM AS CD, KEISYO_NM AS NM FROM M32_TOKSK WHERE KAISYA_CD = @KAISYA_CD AND KEISYO_NM <> '' " &
                        "UNION SELECT KEISYO_NM, KEISYO_NM FROM M42_SIRSK WHERE KAISYA_CD = @KAISYA_CD AND KEISYO_NM <> '' ORDER BY CD",
                        "敬称", PI_AddBlank, PO_ErrMsg, PI_Combos)
    End Function

    ''' <summary>入金グループコンボ：得意先に登録されている入金グループ</summary>
    Public Function FK04_SetCombo_NyukinGrp(ByVal PI_AddBlank As Boolean, ByRef PO_ErrMsg As String, ByVal ParamArray PI_Combos As Object()) As Integer
        ' DISTINCT is needed because many customers share one group; blank values are excluded so
        ' the only empty row is the one PI_AddBlank adds.
        Return SetCombo("SELECT DISTINCT NYUKIN_GRP_KBN AS CD, NYUKIN_GRP_KBN AS NM FROM M32_TOKSK " &
                        "WHERE KAISYA_CD = @KAISYA_CD AND NYUKIN_GRP_KBN <> '' ORDER BY CD",
                        "入金グループ", PI_AddBlank, PO_ErrMsg, PI_Combos)
    End Function

    ''' <summary>単位コンボ：商品に登録されている単位・重量単位・ケース単位</summary>
    Public Function FK04_SetCombo_Tani(ByVal PI_AddBlank As Boolean, ByRef PO_ErrMsg As String, ByVal ParamArray PI_Combos As Object()) As Integer
        ' The three selects read different columns of the same table, and UNION merges a unit name
        ' found in more than one column into a single entry.
        Return SetCombo("SELECT TANI_NM AS CD, TANI_NM AS NM FROM M52_HIN WHERE KAISYA_CD = @KAISYA_CD AND TANI_NM <> '' " &
                        "UNION SELECT JUR_TANI_NM, JUR_TANI_NM FROM M52_HIN WHERE KAISYA_CD = @KAISYA_CD AND JUR_TANI_NM <> '' " &
                        "UNION SELECT CASE_TANI_NM, CASE_TANI_NM FROM M52_HIN WHERE KAISYA_CD = @KAISYA_CD AND CASE_TANI_NM <> '' ORDER BY CD",
                        "単位", PI_AddBlank, PO_ErrMsg, PI_Combos)
    End Function

    ''' <summary>
    ''' 締切形式 PI_SimeType の締日１～３の選択肢：月締は 1～27・99（締日２・３は 0 から）で締日１は 99、週締は締日１が
    ''' 91（月曜）～97（日曜）で 91、締日２・３は 0 だけ、都度は 0 だけ。締日２・３は先頭を選ぶ。
    ''' </summary>
    Public Sub FK04_SetSimeYmdList(ByVal PI_SimeType As FKDef.genmSimeType, ByVal PI_Cbo1 As Ctl_GcColorCombo, ByVal PI_Cbo2 As Ctl_GcColorCombo,
                                   ByVal PI_Cbo3 As Ctl_GcColorCombo)
        ' All three combos are cleared first, so switching the closing type leaves no choices from
        ' the previous type.
        For Each cbo As Ctl_GcColorCombo In New Ctl_GcColorCombo() {PI_Cbo1, PI_Cbo2, PI_Cbo3}
            cbo.Items.Clear()
        Next
        If PI_SimeType = FKDef.genmSimeType.Tuki Then
            ' The loop runs 0 to 27, but combo 1 skips 0, so it gets 1 to 27 while combos 2 and 3
            ' get 0 to 27. After "99" is appended, combo 1 has 28 items with "99" at index 27.
            For i As Integer = 0 To 27
                If i > 0 Then PI_Cbo1.Items.Add(CStr(i))
                PI_Cbo2.Items.Add(CStr(i))
                PI_Cbo3.Items.Add(CStr(i))
            Next
            PI_Cbo1.Items.Add("99")
            PI_Cbo2.Items.Add("99")
            PI_Cbo3.Items.Add("99")
            ' Count - 1 is the index of the "99" just appended, so combo 1 starts on 99.
            PI_Cbo1.SelectedIndex = PI_Cbo1.Items.Count - 1
        ElseIf PI_SimeType = FKDef.genmSimeType.Syu Then
            For i As Integer = 91 To 97
                PI_Cbo1.Items.Add(CStr(i))
            Next
            PI_Cbo2.Items.Add("0")
            PI_Cbo3.Items.Add("0")
            PI_Cbo1.SelectedIndex = 0
        Else
            PI_Cbo1.Items.Add("0")
            PI_Cbo2.Items.Add("0")
            PI_Cbo3.Items.Add("0")
            PI_Cbo1.SelectedIndex = 0
        End If
        ' Each branch adds "0" as the first item of combos 2 and 3, so index 0 selects "0" for
        ' every closing type.
        PI_Cbo2.SelectedIndex = 0
        PI_Cbo3.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' コンボの中から PI_Key の項目を探す。PI_Col が 0 ならキー（Tag）、1 なら表示文字で比べる（前後の空白は
    ''' 無視）。PI_Select が True なら見つけた項目を選び、見つからなければ PI_NotFoundIdx の項目を選ぶ。
    ''' 見つけた位置（なければ -1）を返す。
    ''' </summary>
    Public Function FK04_GetComboSelectIndex(ByRef PI_Combo As Object, ByVal PI_Key As String, Optional ByVal PI_Select As Boolean = True,
                                             Optional ByVal PI_NotFoundIdx As Integer = -1, Optional ByVal PI_Col As Integer = 0) As Integer
        ' DirectCast throws if the object is not a Ctl_GcColorCombo. The parameter is ByRef but is
        ' never reassigned.
        Dim cbo As Ctl_GcColorCombo = DirectCast(PI_Combo, Ctl_GcColorCombo)
        ' A Nothing key becomes "", so it matches the blank row that SetCombo adds, whose key is
        ' "".
        Dim key As String = If(PI_Key, "").Trim()
        Dim found As Integer = -1
        For i As Integer = 0 To cbo.Items.Count - 1
            Dim item = cbo.Items(i)
            ' Only 1 compares the display text; 0 and any other value compare the Tag, and a
            ' Nothing Tag counts as "".
            Dim value As String = If(PI_Col = 1, item.Text, If(item.Tag Is Nothing, "", item.Tag.ToString()))
            ' The search stops at the first match, so a later item with the same key is never
            ' found.
            If If(value, "").Trim() = key Then
                found = i
                Exit For
            End If
        Next
        If PI_Select Then
            Dim idx As Integer = If(found >= 0, found, PI_NotFoundIdx)
            ' A fallback index that is not below the item count clears the selection. Example:
            ' with 3 items, a missing key and PI_NotFoundIdx 5, the selection becomes -1.
            cbo.SelectedIndex = If(idx < cbo.Items.Count, idx, -1)
        End If
        ' The found position is returned rather than the selected one, so a caller can tell a real
        ' match from the fallback.
        Return found
    End Function

    ''' <summary>インストールされているプリンタの一覧。PO_DefPrinter に既定のプリンタを返す。</summary>
    Public Function FK04_GetPrinter(ByRef PO_DefPrinter As String) As String()
        Dim printers As String() = PrintDevice.InstalledPrinters()
        PO_DefPrinter = FK01.gstrDefaultPrinterNm
        ' The first installed printer is used only when no default name is held; with no printers
        ' installed, the default stays "".
        If PO_DefPrinter = "" AndAlso printers.Length > 0 Then PO_DefPrinter = printers(0)
        Return printers
    End Function

    ''' <summary>SQL の結果（CD, NM）をコンボに入れる。0、または -255（PO_ErrMsg）。</summary>
    Private Function SetCombo(ByVal PI_Sql As String, ByVal PI_Title As String, ByVal PI_AddBlank As Boolean,
                              ByRef PO_ErrMsg As String, ByVal PI_Combos As Object()) As Integer
        ' The message is cleared first, so callers see "" whenever the result is 0.
        PO_ErrMsg = ""
        Try
            Dim ds As New DataSet
            If FK01.gcnnMain.ExecuteAdapter(PI_Sql, ds, "", New SqlParameter("@KAISYA_CD", FK01.gstrKaiCd)) < 0 Then
                PO_ErrMsg = PI_Title & "の読込みに失敗しました" & vbCrLf & FK01.gcnnMain.ErrMsg
                Return -255
            End If
            ' One query result fills every combo passed, so all of them get the same list. With no
            ' combos passed, the query still runs and 0 is returned.
            For Each obj As Object In PI_Combos
                Dim cbo As Ctl_GcColorCombo = DirectCast(obj, Ctl_GcColorCombo)
                ' Each combo is cleared, so calling again replaces the list instead of appending
                ' to it.
                cbo.Items.Clear()
                If PI_AddBlank Then cbo.AddList("", "")
                For Each row As DataRow In ds.Tables(0).Rows
                    ' Values are trimmed, so padded database values still match the trimmed keys
                    ' compared in FK04_GetComboSelectIndex.
                    cbo.AddList(row("NM").ToString().Trim(), row("CD").ToString().Trim())
                Next
                '先頭の項目（空の行があればそれ）を選んでおく
                If cbo.Items.Count > 0 Then cbo.SelectedIndex = 0
            Next
            Return 0
        Catch ex As Exception
            ' Any exception, such as a non-combo argument or a missing CD or NM column, becomes
            ' -255 with the exception text.
            PO_ErrMsg = ex.Message
            Return -255
        End Try
    End Function

End Module
