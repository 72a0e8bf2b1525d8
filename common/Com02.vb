Imports AdvanceSoftware.VBReport8

''' <summary>印刷の共通処理：使うプリンタの確認、帳票エラーの判定</summary>
Public Module Com02

    ''' <summary>
    ''' PI_Printer がインストールされているプリンタなら、その名前（インストール時の表記）を返し、PO_Found を
    ''' True にする。空・インストールされていないときは "" を返し PO_Found を False にする。
    ''' PO_DefPrinter には既定のプリンタ（起動時の既定、なければ先頭のプリンタ）を返す。
    ''' </summary>
    Public Function Com02_CheckWanPrinter(ByVal PI_Printer As String, ByRef PO_DefPrinter As String, ByRef PO_Found As Boolean) As String
        ' The installed printer names, as reported by the report library, are both the list to
        ' match against and the fallback for the default.
        Dim printers As String() = PrintDevice.InstalledPrinters()
        ' The default printer comes from the global kept in FK01. When that is empty, the first
        ' installed printer is used. PO_DefPrinter stays "" when no printer is installed.
        PO_DefPrinter = FK01.gstrDefaultPrinterNm
        If PO_DefPrinter = "" AndAlso printers.Length > 0 Then PO_DefPrinter = printers(0)
        PO_Found = False
        ' Nothing is treated as "" and surrounding spaces are removed. A blank name therefore
        ' returns "" with PO_Found False, without a search.
        Dim name As String = If(PI_Printer, "").Trim()
        If name = "" Then Return ""
        For Each p As String In printers
            ' The match ignores case, and the installed spelling is returned. So a request in
            ' lower case returns the name exactly as the system lists it.
            If String.Equals(p, name, StringComparison.OrdinalIgnoreCase) Then
                PO_Found = True
                Return p
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' 帳票作成中のエラーを判定する。名前付きセルが見つからないエラー（その書込みだけ飛ばして帳票は続く）は
    ''' メッセージで知らせる。帳票を止めるエラーは続いて例外になり、呼出側の処理が表示する。
    ''' </summary>
    Public Sub Com02_JudgeVBReportError(ByRef PI_Report As CellReport, ByRef PI_Err As ReportErrorEventArgs)
        ' Only CellNotFound shows a message. Every other error code returns here without any
        ' display and is left to the exception that follows.
        If PI_Err.ErrorCode <> ReportErrorCode.CellNotFound Then Exit Sub
        MessageBox.Show("帳票の作成でエラーが発生しました" & vbCrLf & PI_Err.Message,
                        FK01.gstrPgNm, MessageBoxButtons.OK, MessageBoxIcon.Warning)
    End Sub

End Module
