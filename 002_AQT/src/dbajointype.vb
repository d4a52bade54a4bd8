' Teaches the four SQL join types with a small customer table, a revenue table and a result grid
' that shows what each join returns. On load the form sets up three grids, fills the customer and
' revenue grids with four fixed rows each, then sets jtype to 0 and draws the inner join result
' and its description. Choosing a radio button stores that button's Tag number in jtype, rebuilds
' the result grid and refreshes the text and colours through join_desc. The shared jtype field is
' the only input loadGridxgc reads, so it must be set before that routine runs.
Option Strict Off
Option Explicit On

Friend Class dbajointype
	Inherits System.Windows.Forms.Form
	'---------------------------------------------------------------------------------------
	' file        : common/aqtajointype
	' module      : displays summary of join-types, and (non-interactive) example of each
	'---------------------------------------------------------------------------------------
	
	Private jtype As Short
	
	''' <summary>
	''' Writes the explanation into Label4 and colours Picture1 (customer side) and Picture2
	''' (revenue side) to mark which table keeps all its rows; an index outside 0 to 3 matches no
	''' case and leaves the text and both side colours as they were.
	''' </summary>
	Private Sub join_desc(ByRef index As Short)
		Try
			' Set before the Select because cases 1 and 3 copy this colour onto the side panels.
			Picture3.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFF80)
			
			Select Case index
				Case 0
					Label4.Text = "Inner join shows rows only when they match in both tables:" & vbNewLine & vbNewLine & "Customers which did not have any revenue are excluded from the result" & vbNewLine & vbNewLine & "Revenue items which do not come from a customer are also excluded" & vbNewLine & vbNewLine & "This query is often used in cases when you know there will be a match between these tables (eg. when one is a lookup-table)."
					Picture1.BackColor = System.Drawing.Color.White
					Picture2.BackColor = System.Drawing.Color.White
				Case 1
					Label4.Text = "Left Outer join gives all rows from the left table (even if they don't have a match in the right table), plus the matching rows in the right table." & vbNewLine & vbNewLine & "This might be a suitable query to show all customers, and their revenue (if any)" & vbNewLine & vbNewLine & "Revenue items which do not come from a customer are excluded." & vbNewLine & vbNewLine & "Where there is a Customer but no Revenue, the Revenue columns are NULL"
					Picture1.BackColor = Picture3.BackColor
					Picture2.BackColor = System.Drawing.Color.White
				Case 2
					Label4.Text = "Right Outer join gives all rows from the right table (even if they don't have a match in the left table), plus the matching rows in the left table." & vbNewLine & vbNewLine & "This might be a suitable query to show all revenue, and the associated customer (if any)" & vbNewLine & vbNewLine & "Customers which did not have any revenue are excluded from the result" & vbNewLine & vbNewLine & "Where there is Revenue but no Customer, the Customer columns are NULL"
					Picture1.BackColor = System.Drawing.Color.White
					Picture2.BackColor = System.Drawing.Color.Cyan
				Case 3
					Label4.Text = "Full Outer join gives rows from both tables (even if they don't have a match in the other table)" & vbNewLine & vbNewLine & "All rows in both tables are shown" & vbNewLine & vbNewLine & "This is generally a less useful query than the others."
					Picture1.BackColor = Picture3.BackColor
					Picture2.BackColor = Picture3.BackColor
			End Select
			
		Catch excep As Exception
			err_msg_simple("dbajointype > join_desc: ", excep.Message, "")
		End Try
	End Sub
	
	Private Sub comok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comok.Click
		Me.Close()
	End Sub
	
	''' <summary>
	''' Order matters: each grid gets its columns before rows are added, and the blank rows must
	''' exist before loadGridxga and loadGridxgb write into them by index.
	''' </summary>
	Private Sub dbajointype_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
		
		Try
			initialise_form(Me, False)
			
			'dont display grids whilst loading data - speed things up
			xga.Visible = False
			xgb.Visible = False
			xgc.Visible = False
			
			grid_setup_xg(xga, True, True, "simple")
			grid_setup_xg(xgb, True, True, "simple")
			grid_setup_xg(xgc, True, True, "simple")

			' Names and widths are positional comma lists, so the two strings must keep the same
			' count.
			grid_setcols_xg(xga, "Customer,Name,City", "40,110,80", False, "", "", "", True, "", False, "")
			grid_setcols_xg(xgb, "Customer,Month,Sales", "60,60,60", False, "", "", "", True, "", False, "")
			' Six columns, the three customer fields then the three revenue fields; loadGridxgc
			' fills cell indexes 0 to 5 in exactly this order.
			grid_setcols_xg(xgc, "Customer,Name,City,Revenue Customer,Month,Sales", "40,110,80,120,60,60", False, "", "", "", True, "", False, "")
			
			' Four blank rows in each source grid, since the loaders assign to row indexes 0 to 3
			' and would fail on a missing row; xgc is left empty because loadGridxgc adds its own
			' rows.
			For i = 0 To 3
				xga.DataRows.AddNew().EndEdit()
				xgb.DataRows.AddNew().EndEdit()
			Next 
			
			loadGridxga()
			loadGridxgb()
			
			' Must precede loadGridxgc, which decides its rows from jtype; 0 gives the inner join
			' as the default.
			jtype = 0
			loadGridxgc()
			'default to INNER join
			Call join_desc(CShort(jtype))
			
			' turn grid(s) back ON
			xga.Visible = True
			xgb.Visible = True
			xgc.Visible = True
			
		Catch excep As Exception
			err_msg_simple("dbajointype > dbajointype_Load: ", excep.Message, "")
		End Try
	End Sub
	
	''' <summary>
	''' Customers 0001 to 0004; there is no Try here, so any error is caught by the Load handler.
	''' </summary>
	Private Sub loadGridxga()
        xga.DataRows.Item(0).Cells.Item(0).Value = "0001"
        xga.DataRows.Item(0).Cells.Item(1).Value = "Alan Porter"
        xga.DataRows.Item(0).Cells.Item(2).Value = "Mammoth"

        xga.DataRows.Item(1).Cells.Item(0).Value = "0002"
        xga.DataRows.Item(1).Cells.Item(1).Value = "Brian Oakes"
        xga.DataRows.Item(1).Cells.Item(2).Value = "Sheffield"

        xga.DataRows.Item(2).Cells.Item(0).Value = "0003"
        xga.DataRows.Item(2).Cells.Item(1).Value = "Pierre Dumont"
        xga.DataRows.Item(2).Cells.Item(2).Value = "Aix"

        xga.DataRows.Item(3).Cells.Item(0).Value = "0004"
        xga.DataRows.Item(3).Cells.Item(1).Value = "Tom Archer"
        xga.DataRows.Item(3).Cells.Item(2).Value = "Pohara"

    End Sub
	
	''' <summary>
	''' Customer 0001 has two sales and 0003 one, 0002 and 0004 have none, and the "(cash)" row
	''' matches no customer; these gaps are what make the four join results differ.
	''' </summary>
	Private Sub loadGridxgb()
        xgb.DataRows.Item(0).Cells.Item(0).Value = "0001"
        xgb.datarows.Item(0).Cells.Item(1).Value = "Feb"
        xgb.datarows.Item(0).Cells.Item(2).Value = "$2000"

        xgb.DataRows.Item(1).Cells.Item(0).Value = "0001"
        xgb.DataRows.Item(1).Cells.Item(1).Value = "Mar"
        xgb.DataRows.Item(1).Cells.Item(2).Value = "$1500"

        xgb.DataRows.Item(2).Cells.Item(0).Value = "0003"
        xgb.DataRows.Item(2).Cells.Item(1).Value = "Feb"
        xgb.DataRows.Item(2).Cells.Item(2).Value = "$2000"

        xgb.DataRows.Item(3).Cells.Item(0).Value = "(cash)"
        xgb.DataRows.Item(3).Cells.Item(1).Value = "Mar"
        xgb.DataRows.Item(3).Cells.Item(2).Value = "$900"
    End Sub
	
	''' <summary>
	''' The result rows are written by hand, not computed from xga and xgb, so any change to the
	''' sample data must be repeated here. The 0001 and 0003 rows always appear; row counts come out
	''' as inner 3, left 5, right 4, full 6.
	''' </summary>
	Private Sub loadGridxgc()
        Dim datarow1, datarow2, datarow3, datarow4, datarow5, datarow6 As Xceed.Grid.DataRow
        Try
            ' Leaves the grid untouched if no columns are defined yet, since the cell indexes
            ' below would not exist.
            If xgc.Columns.Count = 0 Then Exit Sub

            ' LEFT JOIN

            ' LEFT JOIN means ALL customers plus matching in Revenue

            xgc.DataRows.Clear()

            ' The grid was cleared just above, so each call rebuilds the whole result instead of
            ' appending to the previous join.
            datarow1 = xgc.DataRows.AddNew()
            With datarow1
                .Cells.Item(0).Value = "0001"
                .cells.Item(1).Value = "Alan Porter"
                .cells.Item(2).Value = "Mammoth"
                .cells.Item(3).Value = "0001"
                .cells.Item(4).Value = "Feb"
                .Cells.Item(5).Value = "$2000"
                .EndEdit()
            End With

            datarow2 = xgc.DataRows.AddNew()
            With datarow2
                .Cells.Item(0).value = "0001"
                .cells.Item(1).Value = "Alan Porter"
                .cells.Item(2).value = "Mammoth"
                .cells.Item(3).value = "0001"
                .cells.Item(4).value = "Mar"
                .Cells.Item(5).value = "$1500"
                .EndEdit()
            End With

            ' Customers with no revenue, with "(null)" text in the revenue columns; placed between
            ' the matched rows so the result stays in customer ID order.
            If jtype = 1 Or jtype = 3 Then 'LFET OR FULL join
                datarow3 = xgc.DataRows.AddNew()
                With datarow3
                    .cells.Item(0).Value = "0002"
                    .cells.Item(1).Value = "Brian Oakes"
                    .cells.Item(2).Value = "Sheffield"
                    .cells.Item(3).value = "(null)"
                    .cells.Item(4).value = "(null)"
                    .cells.Item(5).Value = "(null)"
                    .EndEdit()
                End With
            End If

            datarow4 = xgc.DataRows.AddNew()
            With datarow4
                .cells.Item(0).Value = "0003"
                .cells.Item(1).Value = "Pierre Dumont"
                .cells.Item(2).Value = "Aix"
                .cells.Item(3).Value = "0003"
                .cells.Item(4).Value = "Feb"
                .Cells.Item(5).Value = "$2000"
                .EndEdit()
            End With

            ' Same condition as the 0002 row, for customer 0004, which also has no revenue.
            If jtype = 1 Or jtype = 3 Then 'LFET OR FULL join
                datarow5 = xgc.DataRows.AddNew()
                With datarow5
                    .cells.Item(0).Value = "0004"
                    .cells.Item(1).Value = "Tom Archer"
                    .cells.Item(2).Value = "Pohara"
                    .cells.Item(3).value = "(null)"
                    .cells.Item(4).value = "(null)"
                    .cells.Item(5).Value = "(null)"
                    .EndEdit()
                End With
            End If

            ' The unmatched revenue row goes last, with "(null)" in the customer columns.
            If jtype = 2 Or jtype = 3 Then 'RIGHT OR FULL join
                datarow6 = xgc.DataRows.AddNew()
                With datarow6
                    .cells.Item(0).Value = "(null)"
                    .cells.Item(1).Value = "(null)"
                    .cells.Item(2).Value = "(null)"
                    .cells.Item(3).Value = "(cash)"
                    .cells.Item(4).Value = "Mar"
                    .Cells.Item(5).Value = "$900"
                    .EndEdit()
                End With
            End If

        Catch excep As Exception
            err_msg_simple("dabjointype > loadGridxgc: ", excep.Message, "")
        End Try
    End Sub
	
	''' <summary>
	''' Shared by all four radio buttons; it fires for the button losing its check as well as the
	''' one gaining it, so the Checked test lets only the newly selected button redraw.
	''' </summary>
	Private Sub optjtype_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _optjtype_1.CheckedChanged, _optjtype_3.CheckedChanged, _optjtype_0.CheckedChanged, _optjtype_2.CheckedChanged
		Try
			Dim doit As Short
			
			' uses .Tag since control arrays are not available in .NET
			If eventSender.Checked Then
				' Val turns the Tag into a number, so a Tag with no leading digits yields 0 and
				' selects the inner join; the late-bound Checked and Tag accesses rely on Option
				' Strict Off.
				doit = Val(eventSender.tag)
				' Stored before loadGridxgc because that routine reads the field, not doit.
				jtype = doit
				
				' loadGridxgc
				loadGridxgc()
				
				Call join_desc(doit)
			End If
			
		Catch excep As Exception
			err_msg_simple("dbajointype > optjtype_CheckedChanged: ", excep.Message, "")
		End Try
	End Sub
End Class
