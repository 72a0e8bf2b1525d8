Partial Class FRM_FK03_PRD
    Inherits System.Windows.Forms.Form

End Class
