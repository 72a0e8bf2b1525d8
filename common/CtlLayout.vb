Imports FarPoint.Win.Spread

''' <summary>
''' 伝票入力画面（見積・売上・製造）のデザイナが部品を置く手順：入力欄、表示ラベル、項目名、ラジオボタン、
''' 明細のセルのエディタ、明細の見出し。
''' </summary>
Public Module CtlLayout

    ''' <summary>入力欄を置く</summary>
    Public Sub Place(ByVal PI_Parent As Control, ByVal PI_Ctl As Control, ByVal PI_Name As String, ByVal PI_X As Integer, ByVal PI_Y As Integer,
                     ByVal PI_Width As Integer, ByVal PI_TabIndex As Integer)
        ' Every input field gets the same height of 22 and is added to the parent only after its
        ' position, size and tab order are set.
        PI_Ctl.Location = New Point(PI_X, PI_Y)
        PI_Ctl.Name = PI_Name
        PI_Ctl.Size = New Size(PI_Width, 22)
        PI_Ctl.TabIndex = PI_TabIndex
        PI_Parent.Controls.Add(PI_Ctl)
    End Sub

    ''' <summary>表示だけのラベル（枠付き）を置く</summary>
    Public Sub PlaceLabel(ByVal PI_Parent As Control, ByVal PI_Lbl As Label, ByVal PI_Name As String, ByVal PI_X As Integer, ByVal PI_Y As Integer,
                          ByVal PI_Width As Integer)
        ' The single border makes a display-only value look different from an item title, which
        ' has no border.
        PI_Lbl.BorderStyle = BorderStyle.FixedSingle
        PI_Lbl.Location = New Point(PI_X, PI_Y)
        PI_Lbl.Name = PI_Name
        PI_Lbl.Size = New Size(PI_Width, 22)
        PI_Lbl.TextAlign = ContentAlignment.MiddleLeft
        PI_Parent.Controls.Add(PI_Lbl)
    End Sub

    ''' <summary>項目名を置く</summary>
    Public Sub AddTitle(ByVal PI_Parent As Control, ByVal PI_Text As String, ByVal PI_X As Integer, ByVal PI_Y As Integer, ByVal PI_Width As Integer)
        Dim lbl As New Label()
        lbl.Location = New Point(PI_X, PI_Y)
        ' Titles are 18 high and get no name or tab index, so they cannot be looked up by name
        ' later.
        lbl.Size = New Size(PI_Width, 18)
        lbl.Text = PI_Text
        PI_Parent.Controls.Add(lbl)
    End Sub

    ''' <summary>PI_Parent の中の PI_Idx 番目（幅 PI_Width、間 4）にラジオボタンを置く</summary>
    Public Sub PlaceRadio(ByVal PI_Parent As Control, ByVal PI_Rad As RadioButton, ByVal PI_Name As String, ByVal PI_Text As String,
                          ByVal PI_Idx As Integer, ByVal PI_Width As Integer)
        ' Slots are PI_Width + 4 wide, starting 4 from the left. Example: index 2 with width 60
        ' gives x = 4 + 2 × 64 = 132, at y 2.
        PI_Rad.Location = New Point(4 + PI_Idx * (PI_Width + 4), 2)
        PI_Rad.Name = PI_Name
        PI_Rad.Size = New Size(PI_Width, 20)
        ' The tab order follows the index, so Tab moves through the radio buttons from left to
        ' right.
        PI_Rad.TabIndex = PI_Idx
        PI_Rad.Text = PI_Text
        PI_Parent.Controls.Add(PI_Rad)
    End Sub

    ''' <summary>セルのエディタ：スプレッドの上に重ね、使うときだけセルの位置に表示する</summary>
    Public Sub PlaceEditor(ByVal PI_Parent As Control, ByVal PI_Ctl As Control, ByVal PI_Name As String)
        PI_Ctl.Name = PI_Name
        ' The editor starts hidden with TabStop off, so Tab never lands on it while no cell is
        ' being edited.
        PI_Ctl.Visible = False
        PI_Ctl.TabStop = False
        PI_Parent.Controls.Add(PI_Ctl)
    End Sub

    ''' <summary>明細の見出し（段 PI_Dan、列 PI_Col）と、PI_Width が 0 でなければ列幅</summary>
    Public Sub SetHeader(ByVal PI_Sheet As SheetView, ByVal PI_Dan As Integer, ByVal PI_Col As Integer, ByVal PI_Text As String, ByVal PI_Width As Integer)
        ' PI_Dan selects the header row, which allows headers with more than one row.
        PI_Sheet.ColumnHeader.Cells(PI_Dan, PI_Col).Text = PI_Text
        ' A width of 0 or less leaves the current column width unchanged.
        If PI_Width > 0 Then
            PI_Sheet.Columns(PI_Col).Width = PI_Width
        End If
    End Sub

End Module
