Imports System.Collections.Specialized

''' <summary>
''' Helpers shared by the forms: database nulls, protocol names and the combo lists built from
''' the CTools data maps.
''' </summary>
Module Utils
    ''' <summary>
    ''' Nothing and DBNull both become "", and every other value becomes its ToString text.
    ''' </summary>
    Public Function NullToString(ByVal value As Object) As String
        If value Is Nothing OrElse IsDBNull(value) Then Return ""
        Return value.ToString()
    End Function

    ''' <summary>
    ''' Nulls become 0. Other values go through CInt, which rounds fractions to even (2.5 gives 2)
    ''' and throws on text that is not a number.
    ''' </summary>
    Public Function NullToInteger(ByVal value As Object) As Integer
        If value Is Nothing OrElse IsDBNull(value) Then Return 0
        Return CInt(value)
    End Function

    Public Function getProtocolName(ByVal protocol As Global.ZALTETIX.Common.MonitorProtocol) As String
        Return protocol.ToString()
    End Function

    ''' <summary>
    ''' Each entry becomes one row, "key" + separator + "value". Column 0 holds the number that
    ''' GetSelectedComboValue and SelectValueInCombo read back.
    ''' </summary>
    Public Sub BuildListFromDataMap(ByVal combo As C1.Win.C1List.C1Combo, ByVal map As IDictionary)
        ' Clearing first keeps a rebuild from duplicating rows.
        combo.ClearItems()
        For Each entry As DictionaryEntry In map
            combo.AddItem(entry.Key.ToString() & combo.AddItemSeparator & entry.Value.ToString())
        Next
    End Sub

    Public Function GetSelectedComboValue(ByVal combo As C1.Win.C1List.C1Combo) As Object
        ' With nothing selected the index is -1, so Nothing is returned instead of reading a row.
        If combo.SelectedIndex < 0 Then Return Nothing
        Return CInt(combo.GetItemText(combo.SelectedIndex, 0))
    End Function

    Public Sub SelectValueInCombo(ByVal combo As C1.Win.C1List.C1Combo, ByVal value As Object)
        For i As Integer = 0 To combo.ListCount - 1
            ' Matches the key text, so a value of 3 selects the row whose column 0 is "3". If no
            ' row matches, the current selection is left as it was.
            If combo.GetItemText(i, 0) = CInt(value).ToString() Then
                combo.SelectedIndex = i
                Exit Sub
            End If
        Next
    End Sub
End Module
