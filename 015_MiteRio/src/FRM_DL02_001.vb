Option Explicit On

''' <summary>
''' 出荷指示書の画面（共通基本画面）。伝票を選んで出荷指示書を印刷する処理はここにないので、画面は題名と
''' 終了（F12）だけを持つ。
''' </summary>
Public Class FRM_DL02_001
    Inherits FRM_COM01_001

    Public Sub New()
        MyBase.New()
        Me.Name = "FRM_DL02_001"
        ' The title comes from C_DOCUMENT_TITLE_SYUKKA and is copied to the window caption.
        Me.lblFrmTitle.Text = C_DOCUMENT_TITLE_SYUKKA
        Me.Text = Me.lblFrmTitle.Text
        ' F5～F11 の処理はないので、基本画面の見出しを消す
        For Each btn As Button In New Button() {btnF5, btnF6, btnF7, btnF8, btnF9, btnF10, btnF11}
            ' Only the captions are cleared; the buttons themselves stay on the base form.
            btn.Text = ""
        Next
    End Sub

    Private Sub FRM_DL02_001_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim strErrMsg As String = ""
        ' A failure only shows a warning; the form still opens.
        If FK01_UpdateActivePG(gstrPgID, Me.Handle, strErrMsg) < 0 Then
            MessageBox.Show(strErrMsg, C_MSGBOX_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

End Class
