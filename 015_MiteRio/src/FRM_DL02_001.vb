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
        Me.lblFrmTitle.Text = C_DOCUMENT_TITLE_SYUKKA
        Me.Text = Me.lblFrmTitle.Text
    End Sub

End Class
