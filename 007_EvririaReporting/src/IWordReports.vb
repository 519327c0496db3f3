Imports System.Drawing

''' <summary>
''' Groups lookups that are keyed by a report name string: template path, template bytes and
''' destination, while pictures are looked up by picture name. The name-keyed methods carry cancel
''' ByRef, letting an implementation tell the caller to stop. ReportHeader takes three strings
''' describing the design file and returns nothing, so any header it builds is applied by the
''' implementer itself. ExecuteReport likewise returns nothing, and its outcome reaches the caller
''' only through cancel.
''' </summary>
Public Interface IWordReports
    '''<summary>
    ''' Retrieves a .bmp picture from the database
    ''' or a file in the same structure
    '''<paramref name="cancel">Cancels the report</paramref>
    '''</summary>
    Function GetPicture(ByVal pictureName As String, ByRef cancel As Boolean) As Image

    '''<summary>
    ''' Retrieves a word template from the database
    ''' or a file in the same structure
    '''<paramref name="cancel">Cancels the report</paramref>
    '''</summary>
    Function GetTemplateLocation(ByVal reportName As String, ByRef cancel As Boolean) As String

    '''<summary>
    ''' Retrieves the destination location of the report
    '''<paramref name="cancel">Cancels the report</paramref>
    '''</summary>
    Function GetDestinationLocation(ByVal reportName As String, ByRef cancel As Boolean) As String

    '''<summary>
    ''' Retrieves a word template from the database
    ''' or a file in the same structure
    '''<paramref name="cancel">Cancels the report</paramref>
    '''</summary>
    Function GetTemplateData(ByVal reportName As String, ByRef cancel As Boolean) As Byte()

    '''<summary>
    ''' Retrieves a header to brand the report with
    ''' information about what the report is and was generated
    ''' with
    '''</summary>
    Sub ReportHeader(ByVal designFileName As String, ByVal designFileCreated As String, ByVal designFileModified As String)

    '''<summary>
    ''' Executes the report with the given parameters
    ''' Most report logic should be in the call controlled by the IWordReport implementor
    ''' </summary>
    Sub ExecuteReport(ByVal reportName As String, ByRef cancel As Boolean)
End Interface
