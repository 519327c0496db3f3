''' <summary>
''' Declares what one report supplies to whatever code runs it: the template, given either as a file
''' path or as raw bytes, a destination path, a callback that fills the loaded document, and a flag
''' for showing the result. Each getter takes cancel ByRef, so the implementer can set it to stop
''' the action and the caller reads it after the call returns. PopulateWordTemplate receives the
''' document only as Object, so implementers cast it themselves and return nothing.
''' </summary>
Public Interface IReport

    '''<summary>
    ''' Returns the fully qualified name of the word template to use
    '''</summary>
    ''' <param name="cancel">set true to cancel this action</param>
    ''' <returns>fully qualified path of template</returns>
    Function GetWordTemplatePath(ByRef cancel As Boolean) As String

    '''<summary>
    ''' Returns the byte stream of the word template to use
    '''</summary>
    ''' <param name="cancel">set true to cancel this action</param>
    ''' <returns>byte stream of template</returns>
    Function GetWordTemplateData(ByRef cancel As Boolean) As Byte()

    '''<summary>
    '''  Returns the fully qualified destination folder and filename 
    '''  Useful when passing an array of reports to be executed together
    '''  And we don't want to show progress/dest location for each sub-report
    '''<paramref name="cancel">Cancels the report</paramref>
    '''</summary>
    Function GetWordDestinationLocation(ByRef cancel As Boolean) As String

    ''' <summary>
    ''' Invoked when a template has been loaded and ready to be
    ''' populated with data.  The sender will be an IApplication object,
    ''' extended by various add-ins.  Populate fields using
    ''' sender.SelectFields(), sender.SelectBookmarks(), etc.
    ''' </summary>
    Sub PopulateWordTemplate(ByVal sender As Object)

    ''' <summary>True if print dialog should be shown</summary>
    ReadOnly Property ShowReport() As Boolean
End Interface
