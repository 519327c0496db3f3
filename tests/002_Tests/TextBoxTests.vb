''' <summary>
''' The text boxes as typed into: keys arrive through OnKeyPress, as the window delivers them.
''' </summary>
Public Class TextBoxTests

    ''' <summary>
    ''' Subclass that exposes the protected OnKeyPress, so a test can hand the numeric box one key
    ''' and see whether its handler swallowed it.
    ''' </summary>
    Private Class TypedNumericTextBox
        Inherits NumericTextBox
        Public Function Accepts(ByVal key As Char) As Boolean
            Dim e As New KeyPressEventArgs(key)
            OnKeyPress(e)
            ' A key counts as accepted when OnKeyPress leaves Handled False; the box sets Handled
            ' to refuse a key.
            Return Not e.Handled
        End Function
    End Class

    ''' <summary>
    ''' OnKeyPress only decides whether a key is allowed and does not change Text, so Type does the
    ''' insertion itself to build up text the way typing would.
    ''' </summary>
    Private Class TypedTextBoxEx
        Inherits TextBoxEx
        ''' <summary>Types the key at the caret, as the box would, and tells whether it went in.</summary>
        Public Function Type(ByVal key As Char) As Boolean
            Dim e As New KeyPressEventArgs(key)
            OnKeyPress(e)
            If e.Handled Then Return False
            ' The key goes in at SelectionStart and the caret moves one past it, so the next Type
            ' lands after it: once "1" and "2" are in, the caret is 2 and "-" gives "12-".
            Dim caret As Integer = SelectionStart
            Text = Text.Insert(caret, key)
            SelectionStart = caret + 1
            Return True
        End Function
        Public Function Validates() As Boolean
            Dim e As New System.ComponentModel.CancelEventArgs()
            OnValidating(e)
            ' OnValidating sets Cancel to refuse the text, so Not Cancel reads as "valid".
            Return Not e.Cancel
        End Function
    End Class

    <Fact>
    Public Sub NumericTextBoxAcceptsOnlyTheNumbersItsSettingsAllow()
        ' Set up as the wizard pages set their numeric boxes.
        Dim box As New TypedNumericTextBox With {.Numeric = True, .CanBeNegative = False, .FormatZeroASBlank = True, .FormatString = "#####0.000"}
        Assert.True(box.Accepts("7"c))
        Assert.True(box.Accepts("."c))
        ' ChrW(8) is backspace, which is let through with the digits and the decimal point.
        Assert.True(box.Accepts(ChrW(8)))
        Assert.False(box.Accepts("x"c))
        Assert.False(box.Accepts("-"c))
        box.CanBeNegative = True
        Assert.True(box.Accepts("-"c))

        box.Text = "3.5"
        ' Setting Text reformats through FormatString, so "3.5" shows with three decimals.
        Assert.Equal("3.500", box.Text)
        Assert.Equal(3.5, box.Value)
        box.Text = "0"
        ' With FormatZeroASBlank set, a zero value is shown as an empty box.
        Assert.Equal("", box.Text)
    End Sub

    <Fact>
    Public Sub TextBoxExTakesOnlyWhatItsMaskAndPatternAllow()
        Dim box As New TypedTextBoxEx With {.InputMask = "99-9", .validExpression = "^\d\d-\d$"}
        Assert.True(box.Type("1"c))
        Assert.False(box.Type("a"c))
        Assert.True(box.Type("2"c))
        ' The mask wants its literal "-" at index 2, so a digit there is refused.
        Assert.False(box.Type("3"c))
        Assert.True(box.Type("-"c))
        ' "12-" passes the mask so far but not the pattern, which needs a digit after the dash.
        Assert.False(box.Validates())
        Assert.True(box.Type("3"c))
        Assert.Equal("12-3", box.Text)
        Assert.True(box.Validates())
    End Sub

    <Fact>
    Public Sub TextBoxHelperTakesTheCasingOfTheMatchingAutoCompleteEntry()
        Dim box As New TextBox With {.Text = "banana"}
        box.AutoCompleteCustomSource.AddRange(New String() {"Cherry", "Banana", "Apple"})
        TextBoxHelper.MatchAutoCompleteEntry(box)
        Assert.Equal("Banana", box.Text)
        box.Text = "ban"
        TextBoxHelper.MatchAutoCompleteEntry(box)
        ' Only a whole-text match takes the entry's casing; "ban" is just a prefix of "Banana" and
        ' stays as typed.
        Assert.Equal("ban", box.Text)
    End Sub

End Class
