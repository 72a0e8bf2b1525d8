<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FRM_FK03_HTU
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    ''' <summary>The controls that all the slip lookups show, and what they do</summary>
    Private m_Sansyo As FK03Sansyo

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_FK03_HTU))
        Me.Name = "FRM_FK03_HTU"
        Me.m_Sansyo = New FK03Sansyo(Me, Me.components, C_GAMEN_NAME, "発注", "発注日", "発注No")
        Me.txtHtuNo = New Ctl_GcColorText(Me.components)
        Me.pnlNyuukaFl = New System.Windows.Forms.Panel
        Me.radNyuukaFl_Mi = New Ctl_ColorRadio
        Me.radNyuukaFl_All = New Ctl_ColorRadio
        Me.radNyuukaFl_Any = New Ctl_ColorRadio
        '
        '検索条件: 発注No、仕入先、入荷状況
        '
        Dim pnl As System.Windows.Forms.Panel = Me.m_Sansyo.pnlJoken1
        FK03Sansyo.TitleLabel(pnl, "発注No", 6, 28)
        FK03Sansyo.NoBox(pnl, Me.txtHtuNo, "txtHtuNo", 86, 28, 3)
        Me.m_Sansyo.PartnerBox("仕入先", "Sirsk", Ctl_GcCdBox.CdBoxMstType.Sirsk)
        FK03Sansyo.TitleLabel(pnl, "入荷状況", 6, 100)
        FK03Sansyo.RadioPanel(pnl, Me.pnlNyuukaFl, "pnlNyuukaFl", 86, 100, 300, 30)
        FK03Sansyo.Radio(Me.pnlNyuukaFl, Me.radNyuukaFl_Mi, "radNyuukaFl_Mi", "未入荷あり", 4, 0, 106, 0)
        FK03Sansyo.Radio(Me.pnlNyuukaFl, Me.radNyuukaFl_All, "radNyuukaFl_All", "入荷済", 114, 0, 86, 1)
        FK03Sansyo.Radio(Me.pnlNyuukaFl, Me.radNyuukaFl_Any, "radNyuukaFl_Any", "すべて", 204, 0, 86, 2)
        '
        '詳細条件: 事業所・部課、担当者・入力者、件名・商品
        '
        Me.m_Sansyo.KenmeiHinLine(3)
        '
        '検索結果
        '
        Me.m_Sansyo.SetColumns([Enum].GetNames(GetType(colIdx)), "発注No")
        Me.m_Sansyo.SpdColumn(2, "発注日", 90, FarPoint.Win.Spread.CellHorizontalAlignment.Center)
        Me.m_Sansyo.SpdColumn(3, "仕入先ｺｰﾄﾞ", 90, FarPoint.Win.Spread.CellHorizontalAlignment.Left)
        Me.m_Sansyo.SpdColumn(4, "仕入先名", 180, FarPoint.Win.Spread.CellHorizontalAlignment.Left)
        Me.m_Sansyo.SpdColumn(5, "件名", 160, FarPoint.Win.Spread.CellHorizontalAlignment.Left)
        Me.m_Sansyo.EndInit(CType(resources.GetObject("$this.Icon"), System.Drawing.Icon))
    End Sub

    Friend WithEvents txtHtuNo As Ctl_GcColorText
    Friend WithEvents pnlNyuukaFl As System.Windows.Forms.Panel
    Friend WithEvents radNyuukaFl_Mi As Ctl_ColorRadio
    Friend WithEvents radNyuukaFl_All As Ctl_ColorRadio
    Friend WithEvents radNyuukaFl_Any As Ctl_ColorRadio
End Class
