' Attaches handlers to this form's own ControlAdded and GotFocus events through Handles clauses;
' both handler bodies run no statements.
Option Strict On
Option Explicit On
Partial Public Class FRM_M52_001
	Inherits FRM_COM01_001

	Private Sub FRM_M52_001_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded

	End Sub
	Private Sub FRM_M52_001_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus

	End Sub
End Class
