Imports C1.Win.C1FlexGrid
Imports C1.Win.C1InputPanel

''' <summary>
''' Input as a user makes it in the element and base-data jobs: typing into a grid cell or an
''' input box and committing it, picking from a drop-down, clicking and dragging a grid row.
''' </summary>
Public NotInheritable Class ElementJobs
    ''' <summary>Opens grid cell (row, column), types or picks the value and commits it as Enter does; False when the grid refuses to open the cell.</summary>
    Public Shared Function TypeInto(g As C1FlexGrid, row As Integer, col As String, value As String) As Boolean
        If Not CallPrivate(g, "BeginEdit", row, g.Cols(col).Index, Nothing, False) Then Return False
        Dim ed = PrivateField(g, "editor")
        If TypeOf ed Is ComboBox Then
            ed.SelectedIndex = ed.FindStringExact(value)
        Else
            ed.Text = value
        End If
        CallPrivate(g, "CommitEdit")
        Return True
    End Function

    ''' <summary>The drop-down entries the grid offers in cell (row, column).</summary>
    Public Shared Function Choices(g As C1FlexGrid, row As Integer, col As String) As String()
        Return CType(CallPrivate(g, "ListItems", row, g.Cols(col).Index), Object()).Select(Function(o) o.ToString()).ToArray()
    End Function

    ''' <summary>A mouse event of the left button at the given row, in the fixed column (the row's handle).</summary>
    Public Shared Sub Mouse(g As C1FlexGrid, handler As String, row As Integer)
        CallPrivate(g, handler, New MouseEventArgs(MouseButtons.Left, 1, 5, row * g.Rows.DefaultSize + 2, 0))
    End Sub

    Public Shared Sub SelectRow(g As C1FlexGrid, row As Integer)
        Mouse(g, "OnMouseDown", row)
        Mouse(g, "OnMouseUp", row)
    End Sub

    ''' <summary>Types into a number box and commits it (Enter).</summary>
    Public Shared Sub Enter(box As InputNumericBox, text As String)
        box.Text = text
        CallPrivate(box, "Commit")
    End Sub

    ''' <summary>Picks an entry of a drop-down with the mouse.</summary>
    Public Shared Sub Pick(box As InputComboBox, text As String)
        Dim cb As ComboBox = PrivateField(box, "Inner")
        cb.SelectedIndex = cb.FindStringExact(text)
        CallPrivate(cb, "OnSelectionChangeCommitted", EventArgs.Empty)
    End Sub
End Class
