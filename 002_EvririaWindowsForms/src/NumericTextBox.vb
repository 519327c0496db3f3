''' <summary>
''' A TextBox that, with Numeric on, filters keystrokes and reformats its text through FormattedText
''' on every Text assignment and when it loses focus. With Numeric off, it passes keys and text
''' through unchanged.
''' </summary>
Public Class NumericTextBox
    Inherits Global.System.Windows.Forms.TextBox

    Private _formatString As String
    Private _numeric As Boolean
    Private _canBeNegative As Boolean
    Private _min As Double
    Private _max As Double
    Private _formatZeroAsBlank As Boolean = True


    Public Property FormatZeroASBlank() As Boolean
        Get
            Return _formatZeroAsBlank
        End Get

        Set(ByVal Value As Boolean)
            _formatZeroAsBlank = Value
        End Set
    End Property

    Public Property FormatString() As String
        Get
            Return _formatString
        End Get
        Set(ByVal Value As String)
            _formatString = Value
        End Set
    End Property


    Public Property Numeric() As Boolean
        Get
            Return _numeric
        End Get

        Set(ByVal Value As Boolean)
            _numeric = Value
        End Set
    End Property


    Public Property CanBeNegative() As Boolean
        Get
            Return _canBeNegative
        End Get

        Set(ByVal Value As Boolean)
            _canBeNegative = Value
        End Set
    End Property


    Public Property Max() As Double
        Get
            Return _max
        End Get
        Set(ByVal Value As Double)
            _max = Value
        End Set
    End Property


    Public Property Min() As Double
        Get
            Return _min
        End Get
        Set(ByVal Value As Double)
            _min = Value
        End Set
    End Property

    ''' <summary>
    ''' Characters that IsNumeric accepts, such as digits, pass through. Backspace always passes. A
    ''' period or minus passes only under the caret rules below, and every other key is swallowed.
    ''' </summary>
    Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        If Numeric Then
            If IsNumeric(e.KeyChar) Then
                e.Handled = False
            Else
                e.Handled = True
                Select Case e.KeyChar
                    Case "."
                        If SelectionStart = 0 Then
                            e.Handled = False
                        Else
                            ' A period is refused only at caret position 1 when the text holds a
                            ' minus. With text -5, a period at caret 1 is refused and one at caret
                            ' 2 is accepted.
                            If MyBase.Text.IndexOf("-") > -1 AndAlso SelectionStart = 1 Then
                                e.Handled = True
                            Else
                                e.Handled = False
                            End If
                        End If

                    Case Chr(Keys.Back) 'Backspace
                        e.Handled = False
                    ' A minus is accepted only when CanBeNegative is set and the caret is at the
                    ' start.
                    Case "-"
                        If _canBeNegative Then
                            If SelectionStart = 0 Then
                                e.Handled = False
                            Else
                                e.Handled = True
                            End If
                        Else
                            e.Handled = True
                        End If
                    Case Else
                        e.Handled = True

                End Select

            End If
        Else
            e.Handled = False
        End If

    End Sub

    Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)

        If Numeric Then
            ' Val reads the leading number and ignores the rest, so Val("12kg") is 12 and
            ' Val("kg") is 0. Non-numeric text therefore blanks out when FormatZeroASBlank is set.
            ' Assigning Text here also runs the formatting in the Text setter.
            If ParseNumber(Text) = 0.0 AndAlso _formatZeroAsBlank Then
                Text = ""
            Else
                Text = Format(ParseNumber(Text), FormatString)
            End If

        End If
        MyBase.OnLostFocus(e)

    End Sub

    ''' <summary>
    ''' Re-reads the displayed text on every call, and gives 0 whenever Numeric is off.
    ''' </summary>
    Public ReadOnly Property Value() As Double
        Get
            If _numeric Then
                Return ParseNumber(MyBase.Text)
            Else
                Return 0.0
            End If
        End Get
    End Property

    Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal Value As String)

            ' Every assignment is formatted. For example, with Numeric on and FormatString 0.00,
            ' setting Text to 3.5 stores 3.50.
            MyBase.Text = FormattedText(Value)


        End Set
    End Property

    Public Function FormattedText(ByVal unformatedText As String) As String
        If _numeric Then

            If ParseNumber(unformatedText) = 0.0 AndAlso _formatZeroAsBlank Then
                Return ""
            Else
                Return Format(ParseNumber(unformatedText), _formatString)
            End If
        Else
            Return unformatedText
        End If
    End Function

    Private Shared Function ParseNumber(ByVal s As String) As Double
        Dim d As Double
        If Double.TryParse(s, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, d) Then Return d
        If Double.TryParse(s, System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.CurrentCulture, d) Then Return d
        Return Val(s)
    End Function

    ''' <summary>
    ''' 257 is the Win32 WM_KEYUP message number (&amp;H101).
    ''' </summary>
    Const WM_KEYUP As Integer = 257
    ''' <summary>
    ''' WM_KEYUP messages never reach the base TextBox WndProc; every other message does.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Select Case m.Msg
            Case WM_KEYUP
            Case Else
                MyBase.WndProc(m)
        End Select

    End Sub
End Class
