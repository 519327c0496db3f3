Namespace Configuration

    ''' <summary>Conversions of the text read from the program's data files.</summary>
    Public NotInheritable Class Configuration

        Private Sub New()
        End Sub

        ''' <summary>The number in the text, read in the current culture; text that is no number throws.</summary>
        Public Shared Function CSingle(ByVal text As String) As Single
            Return Single.Parse(text, Globalization.NumberStyles.Float Or Globalization.NumberStyles.AllowThousands, Globalization.CultureInfo.CurrentCulture)
        End Function

    End Class

End Namespace
