''' <summary>
''' Edits a list of custom history fields held in one array, which backs both the list view and the
''' property grid. Adding uses the text box value as name and description with an EqualTo
''' comparison, then appends it to the array and the list. Selecting a list item puts the array
''' element at the same index into the property grid for editing. Deleting rebuilds the array, and
''' RefreshFieldList then redraws the list from it so that list and array indices stay aligned.
''' Setting Fields does not redraw the list, so RefreshFieldList must follow.
''' </summary>
Public Class FormCustomHistoryFields

    ''' <summary>
    ''' Starts with zero length (upper bound -1), so GetLength(0) returns 0 instead of failing on
    ''' Nothing.
    ''' </summary>
    Private m_arrFields(-1) As ClassCustomHistoryField
    Public Property Fields() As ClassCustomHistoryField()
        Get
            Return m_arrFields
        End Get
        Set(ByVal value As ClassCustomHistoryField())
            m_arrFields = value

        End Set
    End Property

    Private Sub AddField()
        If Me.TextBoxFieldToAdd.Text = "" Then Exit Sub
        Dim strFieldName As String = Me.TextBoxFieldToAdd.Text
        Dim objField As New ClassCustomHistoryField
        objField.FieldName = strFieldName
        objField.Description = strFieldName
        objField.ComparisonType = ClassCustomHistoryField.ComparisonTypes.EqualTo
        ' Redimming to the old length grows the array by one while keeping its contents. For
        ' example, 2 fields become 3, and the new field goes in index 2.
        ReDim Preserve m_arrFields(m_arrFields.GetLength(0))
        m_arrFields(m_arrFields.GetLength(0) - 1) = objField
        Me.ListViewFieldsToAdd.Items.Add(strFieldName)
    End Sub

    Friend Sub RefreshFieldList()
        Dim intIndex As Integer
        Me.ListViewFieldsToAdd.Clear()

        If m_arrFields.GetLength(0) > 0 Then
            For intIndex = 0 To (m_arrFields.GetLength(0) - 1)
                Me.ListViewFieldsToAdd.Items.Add(m_arrFields(intIndex).FieldName)
            Next
        End If

    End Sub

    Private Sub ListViewFieldsToAdd_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListViewFieldsToAdd.SelectedIndexChanged
        If Me.ListViewFieldsToAdd.SelectedIndices.Count > 0 Then
            Dim intFieldIndex As Integer
            intFieldIndex = Me.ListViewFieldsToAdd.SelectedIndices(0)
            ' Leaves the grid empty if the list holds an index that the array does not have.
            If Me.m_arrFields.GetLength(0) > intFieldIndex Then
                Me.PropertyGridFieldAttributes.SelectedObject = m_arrFields(intFieldIndex)
            Else
                Me.PropertyGridFieldAttributes.SelectedObject = Nothing
            End If
        End If
    End Sub

    Private Sub ButtonAddField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAddField.Click
        AddField()
    End Sub

    Private Sub TextBoxFieldToAdd_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxFieldToAdd.TextChanged
        ' Keeps the button disabled on empty text, matching the empty check in AddField.
        If TextBoxFieldToAdd.Text = "" Then
            ButtonAddField.Enabled = False
        Else
            ButtonAddField.Enabled = True
        End If
    End Sub

    Private Sub DeleteFieldsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteFieldsToolStripMenuItem.Click
        If Me.ListViewFieldsToAdd.SelectedIndices.Count > 0 Then
            ' With one field or none, the deletion leaves nothing, so the array is cleared at
            ' once. This also avoids an upper bound of -2 below.
            If Me.m_arrFields.GetLength(0) < 2 Then
                ReDim m_arrFields(-1)
                Me.PropertyGridFieldAttributes.SelectedObject = Nothing
                RefreshFieldList()
                Exit Sub
            End If

            Dim intSelectedIndex As Integer
            intSelectedIndex = Me.ListViewFieldsToAdd.SelectedIndices(0)
            Me.PropertyGridFieldAttributes.SelectedObject = Nothing

            Dim intIndex As Integer
            ' An upper bound of length minus 2 gives one fewer element. For example, 4 fields give
            ' indices 0 to 2.
            Dim arrNewFields(m_arrFields.GetLength(0) - 2) As ClassCustomHistoryField

            intIndex = 0
            ' Copies every field except the selected one, and intIndex tracks the next free slot.
            For i As Integer = 0 To (m_arrFields.GetLength(0) - 1)
                If i = intSelectedIndex Then
                Else
                    arrNewFields(intIndex) = m_arrFields(i)
                    intIndex = intIndex + 1
                End If

            Next

            ' Copies the shortened list back into the field array that the rest of the form reads.
            ReDim m_arrFields(arrNewFields.GetLength(0) - 1)

            For i As Integer = 0 To (arrNewFields.GetLength(0) - 1)
                m_arrFields(i) = arrNewFields(i)
            Next

            'remove field from field list
        End If

        ' Redraws the list view so its indices again match the array.
        RefreshFieldList()
    End Sub

    Private Sub DeleteAllFieldsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteAllFieldsToolStripMenuItem.Click
        ReDim m_arrFields(-1)
        PropertyGridFieldAttributes.SelectedObject = Nothing
        Me.RefreshFieldList()
    End Sub

End Class
