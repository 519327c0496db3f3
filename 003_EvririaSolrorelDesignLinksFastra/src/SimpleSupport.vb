''' <summary>The list simple support warning conditions.</summary>
''' <remarks>This class won't be used yet.</remarks>
Partial Public Class SimpleSupportWarningList
#Region " Fields "

#End Region

End Class

''' <summary>The simple support warning conditions.</summary>
''' <remarks>This class won't be used yet.</remarks>
Partial Public Class SimpleSupportWarning

End Class
