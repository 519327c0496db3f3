''' <summary>
''' Helpers that work on a plain TextBox.
''' </summary>
Public Class TextBoxHelper

    '*****************************************************************
    ' Matches a AutoComplete Entry to the CustomSource of the textbox
    '*****************************************************************
    Public Shared Sub MatchAutoCompleteEntry(ByVal textBox As TextBox)
        ' The array is sized to the custom source's count, so an empty source gives an empty array
        ' and no match.
        Dim uArray(textBox.AutoCompleteCustomSource.Count - 1) As String
        Dim iFound As Integer
        textBox.AutoCompleteCustomSource.CopyTo(uArray, 0)
        Array.Sort(uArray)
        ' BinarySearch finds only a whole-entry, case-insensitive match and returns a negative
        ' index otherwise. On a hit, the stored entry's casing replaces the text, so apple becomes
        ' Apple.
        iFound = Array.BinarySearch(uArray, textBox.Text, _
        New CaseInsensitiveComparer())
        If iFound > -1 Then
            textBox.Text = uArray(iFound)
        End If
    End Sub
End Class
