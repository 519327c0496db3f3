Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Globalization
Imports System.Text.RegularExpressions
''' <summary>
''' A TextBox driven by an input mask in which each mask character is a slot. KeyPress accepts a
''' character only if it fits an unused slot reachable from the caret, and Backspace frees the slot
''' filled just before the caret. Validating is cancelled when the text fails the validExpression
''' pattern.
''' </summary>
Public Class TextBoxEx
    Inherits TextBox


    Private Enum InputType
        Numeric = 1
        [Char] = 2
        Automatic = 4
    End Enum

    ''' <summary>
    ''' One slot per mask character. StartPosition and LastPosition bound the caret positions at
    ''' which the slot can be filled. Used and RealPos record whether it is filled and at which
    ''' caret position, with RealPos at -1 while empty. type is the Unicode category of the mask
    ''' character.
    ''' </summary>
    Private Class InputChar
        Public Used As Boolean
        Public Required As Boolean
        Public type As Global.System.Globalization.UnicodeCategory
        Public LastPosition As Integer
        Public StartPosition As Integer
        Public [Char] As Char
        Public CharValue As Char
        Public RealPos As Integer
        Public Function ToString() As String
            Return String.Format("Char:{0},StartPos:{1},LastPos:{2},Type:{3},Used:{4},AsciiChar:{6},Required:{5},RealPos:{7}", _
            [Char], StartPosition, LastPosition, type, Used, Required, Microsoft.VisualBasic.Asc(CharValue), RealPos)
        End Function
    End Class

    Private Class InputCharsCollection
        Inherits CollectionBase
        Private _inputMask As String
        ''' <summary>
        ''' Appends one slot per mask character, so callers must clear the collection first.
        ''' SetPositions runs after the loop because each slot's range depends on its neighbours.
        ''' </summary>
        Public Sub Add(ByVal value As String)
            Dim i As Integer
            _inputMask = value
            For i = 0 To value.Length - 1
                Add(value(i), i)
            Next
            SetPositions()
        End Sub
        Private Sub Add(ByVal value As Char, ByVal pos As Integer)
            Dim CharInfo As New InputChar
            With CharInfo
                .type = Char.GetUnicodeCategory(value)
                .LastPosition = pos
                .Char = value
                .CharValue = Nothing
                .RealPos = -1
            End With
            ' 9 and A are required and 0 and a are optional. Every other mask character is a
            ' required literal.
            Select Case value
                Case "9"c, "A"c
                    CharInfo.Required = True
                Case "0"c, "a"c
                    CharInfo.Required = False
                Case Else
                    CharInfo.Required = True
            End Select
            List.Add(CharInfo)
        End Sub
        ''' <summary>
        ''' Forward pass: a slot starts at the previous slot's start plus one when the previous slot
        ''' is required, or at the same start when it is optional and may be skipped. Backward pass:
        ''' an optional slot takes the next slot's LastPosition, so a run of optional slots
        ''' stretches to the last reachable position. For mask 909 the slot ranges come out as
        ''' [0,0], [1,2] and [1,2].
        ''' </summary>
        Private Sub SetPositions()
            Dim currentChar, otherChar As InputChar
            For Each currentChar In List
                If currentChar.LastPosition = 0 Then
                    currentChar.StartPosition = 0
                ElseIf Not currentChar.Required Then
                    If Not CType(List(currentChar.LastPosition - 1), InputChar).Required Then
                        currentChar.StartPosition = CType(List(currentChar.LastPosition - 1), InputChar).StartPosition
                    Else
                        currentChar.StartPosition = CType(List(currentChar.LastPosition - 1), InputChar).StartPosition + 1
                    End If
                ElseIf currentChar.Required Then
                    If Not CType(List(currentChar.LastPosition - 1), InputChar).Required Then
                        currentChar.StartPosition = CType(List(currentChar.LastPosition - 1), InputChar).StartPosition
                    Else
                        currentChar.StartPosition = CType(List(currentChar.LastPosition - 1), InputChar).StartPosition + 1
                    End If
                End If
            Next
            For i As Integer = Me.List.Count - 1 To 0 Step -1
                otherChar = CType(List(i), InputChar)
                If Not otherChar.Required AndAlso i < Me.List.Count - 1 Then
                    otherChar.LastPosition = CType(List(i + 1), InputChar).LastPosition
                End If
            Next
        End Sub
        Default Public ReadOnly Property Item(ByVal index As Integer) As InputChar
            Get
                Return CType(List(index), InputChar)
            End Get
        End Property
        Public Function GetNextChars(ByVal value As String, ByVal iCurrentPosition As Integer) As Char()
            Return Nothing
        End Function
    End Class

    Private _inputMask As String = ""
    Private _inputChars As New InputCharsCollection
    ''' <summary>
    ''' Only a non-empty pattern builds a new Regex. An invalid pattern throws from the Regex
    ''' constructor after _validString has already changed.
    ''' </summary>
    Private _validExpression As Regex
    Private _validString As String = ""

    Public Property InputMask() As String
        Get
            Return _inputMask
        End Get
        Set(ByVal value As String)
            _inputMask = value
            ' Add appends, so the old slots are cleared before the new mask is parsed.
            _inputChars.Clear()
            _inputChars.Add(_inputMask)
        End Set
    End Property
    Public Property validExpression() As String
        Get
            Return _validString
        End Get
        Set(ByVal Value As String)
            _validString = Value
            _validExpression = Nothing
            If Not Value Is Nothing AndAlso Value.Length > 0 Then
                _validExpression = New Regex(Value)
            End If
        End Set
    End Property
    Private Function IsValid() As Boolean
        Return False
    End Function
    ''' <summary>
    ''' Backspace arrives as control character 8. The slot whose RealPos is one before the caret,
    ''' which holds the character being erased, is emptied and the key goes through. If no slot
    ''' matches, Backspace is checked by IsCharValid like any other key.
    ''' </summary>
    Private Sub TextBoxEx_KeyPress(ByVal sender As Object, _
            ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If Char.GetUnicodeCategory(e.KeyChar) = System.Globalization.UnicodeCategory.Control AndAlso Microsoft.VisualBasic.Asc(e.KeyChar) = 8 Then
            Dim i As Integer
            For i = 0 To _inputChars.Count - 1
                Dim j As InputChar
                j = _inputChars(i)
                If j.RealPos = Me.SelectionStart - 1 Then
                    j.Used = False
                    j.CharValue = Nothing
                    j.RealPos = -1
                    e.Handled = False
                    Exit Sub
                End If
            Next

        End If
        If IsCharValid(e.KeyChar, Me.SelectionStart) Then
            e.Handled = False
            Exit Sub
        End If
        e.Handled = True
    End Sub
    ''' <summary>
    ''' First pass: the first required, unused slot covering the caret either takes c or, if c's
    ''' category differs, stops the scan and leaves its index in iPos. Digit slots take any decimal
    ''' digit, and other slots take only the exact mask character. Second pass: optional digit slots
    ''' up to iPos may take a digit. With mask 909 and slot 0 filled, a digit at caret 1 fills the
    ''' required third slot and a further digit at caret 2 fills the optional middle slot.
    ''' </summary>
    Private Function IsCharValid(ByVal c As Char, _
                ByVal iCurrentPos As Integer) As Boolean
        Dim i As Integer
        Dim currentchar As InputChar
        Dim iPos As Integer
        For i = 0 To Me._inputChars.Count - 1
            currentchar = _inputChars(i)
            iPos = i
            If iCurrentPos >= currentchar.StartPosition AndAlso iCurrentPos <= currentchar.LastPosition _
                    AndAlso currentchar.Required AndAlso Not currentchar.Used Then
                If Char.GetUnicodeCategory(c) = currentchar.type Then
                    Select Case currentchar.type
                        Case System.Globalization.UnicodeCategory.DecimalDigitNumber
                            currentchar.Used = True
                            currentchar.RealPos = iCurrentPos
                            Return True

                        Case Else
                            If currentchar.Char = c Then
                                currentchar.Used = True
                                currentchar.RealPos = iCurrentPos
                                Return True
                            End If
                    End Select
                Else
                    iPos = i
                    Exit For
                End If
            End If
        Next
        Dim j As Integer
        For j = 0 To Math.Min(iPos, _inputChars.Count - 1)
            currentchar = _inputChars(j)
            Select Case currentchar.type
                Case System.Globalization.UnicodeCategory.DecimalDigitNumber
                    If iCurrentPos >= currentchar.StartPosition AndAlso _
                        iCurrentPos <= currentchar.LastPosition _
                        AndAlso (Not currentchar.Required) AndAlso (Not currentchar.Used) AndAlso Char.GetUnicodeCategory(c) = currentchar.type Then
                        currentchar.Used = True
                        currentchar.RealPos = iCurrentPos
                        Return True
                    End If
            End Select
        Next
        Me.SelectionLength = 0
        Return False
    End Function
    ''' <summary>
    ''' IsMatch succeeds on a match anywhere in the text unless the pattern is anchored, so the
    ''' pattern \d{3} accepts ab123. A cancelled Validating keeps focus in the box.
    ''' </summary>
    Protected Overrides Sub OnValidating(ByVal e As CancelEventArgs)
        If _validExpression IsNot Nothing Then
            e.Cancel = Not _validExpression.IsMatch(Me.Text)
        End If
        MyBase.OnValidating(e)
    End Sub
    ''' <summary>
    ''' Delete is marked handled, so only Backspace removes characters, and the KeyPress handler
    ''' frees the matching slot.
    ''' </summary>
    Private Sub TextBoxEx_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Delete Then
            e.Handled = True
        End If
    End Sub
End Class
