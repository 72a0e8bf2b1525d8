<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FRM_COM_FK03
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Protected components As System.ComponentModel.IContainer

    ''' <summary>The controls that all the slip lookups show, and what they do</summary>
    Protected m_Sansyo As FK03Sansyo

    ''' <summary>The shared controls (FK03Sansyo), on the form named as the dialog's class.</summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent(ByVal PI_GamenName As String, ByVal PI_DataName As String, ByVal PI_Joken1Height As Integer)
        Me.components = New System.ComponentModel.Container
        Me.Name = Me.GetType().Name
        Me.m_Sansyo = New FK03Sansyo(Me, Me.components, PI_GamenName, PI_DataName, m_DateTitle, m_NoTitle, PI_Joken1Height:=PI_Joken1Height)
    End Sub

    ''' <summary>
    ''' Ends the dialog's InitializeComponent, once its own conditions are laid out: 件名・商品 as detail
    ''' line 3, the grid's columns (the header query's: slip No, date, partner, 件名), the dialog's icon.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Protected Sub EndInitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(Me.GetType())
        '
        '詳細条件: 事業所・部課、担当者・入力者、件名・商品
        '
        Me.m_Sansyo.KenmeiHinLine(3)
        '
        '検索結果
        '
        Dim pt As String = m_Sql.Partner
        Me.m_Sansyo.SetColumns({"LOG_FL_Dsp", m_Sql.NoCol, "DEN_YMD_Dsp", pt & "_CD", pt & "_NM1", "KENMEI", "TAN_RM", "INPMAN_RM", "CHG_YMD"}, m_NoTitle)
        Me.m_Sansyo.SpdColumn(2, m_DateTitle, 90, FarPoint.Win.Spread.CellHorizontalAlignment.Center)
        Me.m_Sansyo.SpdColumn(3, m_PartnerTitle & "ｺｰﾄﾞ", 90, FarPoint.Win.Spread.CellHorizontalAlignment.Left)
        Me.m_Sansyo.SpdColumn(4, m_PartnerTitle & "名", 180, FarPoint.Win.Spread.CellHorizontalAlignment.Left)
        Me.m_Sansyo.SpdColumn(5, "件名", 160, FarPoint.Win.Spread.CellHorizontalAlignment.Left)
        Me.m_Sansyo.EndInit(CType(resources.GetObject("$this.Icon"), System.Drawing.Icon))
    End Sub

End Class
