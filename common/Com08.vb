Imports System.IO

''' <summary>ファイルの選択と Excel マクロの実行</summary>
Public Module Com08

    ''' <summary>
    ''' 保存先のファイルを選ばせる。初期フォルダ PI_InitDir、初期ファイル名 PI_DefName。選ばれたら PO_Path に
    ''' 入れて 0、キャンセルは -1、エラーは -255（PO_ErrMsg）。
    ''' </summary>
    Public Function COM08_ShowOpenFileDialog(ByVal PI_Title As String, ByVal PI_DefName As String, ByVal PI_InitDir As String,
                                             ByRef PO_Path As String, ByRef PO_ErrMsg As String) As Integer
        Try
            PO_ErrMsg = ""
            ' A save dialog is used, so the chosen file does not need to exist yet.
            ' OverwritePrompt asks before an existing file is replaced.
            Using dlg As New SaveFileDialog
                dlg.Title = PI_Title
                dlg.FileName = PI_DefName
                ' A folder that does not exist is ignored, and the dialog opens in its usual
                ' location.
                If PI_InitDir <> "" AndAlso Directory.Exists(PI_InitDir) Then dlg.InitialDirectory = PI_InitDir
                Dim ext As String = Path.GetExtension(If(PI_DefName, ""))
                If ext <> "" Then
                    dlg.DefaultExt = ext.TrimStart("."c)
                    ' The filter is built from the default name's extension. For example,
                    ' report.xlsx gives DefaultExt xlsx and a filter of *.xlsx plus all files.
                    dlg.Filter = "(*" & ext & ")|*" & ext & "|すべてのファイル(*.*)|*.*"
                End If
                dlg.OverwritePrompt = True
                ' PO_Path is left unchanged when the user cancels.
                If dlg.ShowDialog() <> DialogResult.OK Then Return -1
                PO_Path = dlg.FileName
            End Using
            Return 0
        Catch ex As Exception
            PO_ErrMsg = ex.Message
            Return -255
        End Try
    End Function

    ''' <summary>
    ''' マクロブック PI_Dir\PI_File を開いてマクロ PI_Macro を引数 PI_Args で実行する。マクロは作成済みの
    ''' ファイル PI_OutPath を編集する。0 または -255（PO_ErrMsg）。PI_File は "\FkHb_HenkanMacro.xlsm" のように
    ''' 区切りから始めて渡される。
    ''' </summary>
    Public Function COM08_RunMacro2(ByVal PI_Dir As String, ByVal PI_File As String, ByVal PI_Macro As String,
                                    ByVal PI_OutPath As String, ByRef PO_ErrMsg As String, ByVal PI_Args As String()) As Integer
        PO_ErrMsg = ""
        ' Checks that the file to edit exists before Excel is started, so a missing file fails
        ' without launching Excel.
        If Not File.Exists(PI_OutPath) Then
            PO_ErrMsg = "編集するファイルがありません" & vbCrLf & PI_OutPath
            Return -255
        End If
        ' Leading separators are removed because Path.Combine returns only the second argument
        ' when it is rooted. "\FkHb_HenkanMacro.xlsm" would otherwise drop PI_Dir.
        Return RunMacro(Path.Combine(PI_Dir, PI_File.TrimStart("\"c, "/"c)), PI_Macro, PI_Args, PO_ErrMsg)
    End Function

    ''' <summary>
    ''' テンプレート PI_XlsDir\PI_Template を開いてマクロ PI_Macro を引数 PI_Args で実行する。マクロは結果を
    ''' PI_SavePath に保存する。保存されなければエラー。0 または -255（PO_ErrMsg）。
    ''' </summary>
    Public Function COM08_RunMacro(ByVal PI_XlsDir As String, ByVal PI_Template As String, ByVal PI_Macro As String,
                                   ByVal PI_SavePath As String, ByRef PO_ErrMsg As String, ByVal PI_Args As String()) As Integer
        PO_ErrMsg = ""
        ' PI_Template is combined without trimming, so it must be given as a relative name. A
        ' failure from RunMacro keeps its message in PO_ErrMsg.
        If RunMacro(Path.Combine(PI_XlsDir, PI_Template), PI_Macro, PI_Args, PO_ErrMsg) < 0 Then Return -255
        ' Success is judged only by whether the macro left a file at PI_SavePath.
        If Not File.Exists(PI_SavePath) Then
            PO_ErrMsg = "ファイルが作成されませんでした" & vbCrLf & PI_SavePath
            Return -255
        End If
        Return 0
    End Function

    Private Function RunMacro(ByVal PI_Book As String, ByVal PI_Macro As String, ByVal PI_Args As String(), ByRef PO_ErrMsg As String) As Integer
        Dim xl As Object = Nothing
        Try
            If Not File.Exists(PI_Book) Then
                PO_ErrMsg = "マクロファイルがありません" & vbCrLf & PI_Book
                Return -255
            End If
            ' Excel is late-bound through COM, so calls on xl are resolved at run time and require
            ' Excel to be installed.
            xl = CreateObject("Excel.Application")
            ' Alerts are turned off so that prompts, including the one for unsaved changes on
            ' Quit, do not stop the hidden instance.
            xl.DisplayAlerts = False
            xl.Workbooks.Open(PI_Book)
            ' Nothing is replaced by an empty argument array. Otherwise the strings are converted
            ' to an Object array.
            Dim args As Object() = If(PI_Args Is Nothing, New Object() {}, Array.ConvertAll(PI_Args, Function(a) CObj(a)))
            xl.Run(PI_Macro, args)
            Return 0
        Catch ex As Exception
            PO_ErrMsg = "マクロの実行に失敗しました" & vbCrLf & ex.Message
            Return -255
        Finally
            ' Quit runs in Finally, so Excel is closed after both success and failure. An error
            ' during Quit is swallowed so that it does not replace the result or message already
            ' set.
            If xl IsNot Nothing Then
                Try
                    xl.Quit()
                Catch
                End Try
            End If
        End Try
    End Function

End Module
