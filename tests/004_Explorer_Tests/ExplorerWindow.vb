Imports System.Reflection

''' <summary>
''' Builds the main window as the program does but without its first activation, which runs
''' Form_Loaded and with it the licence check; the tests begin behind that check. Open does what
''' Form_Loaded does ahead of the check (the views into their tab pages, the wizard pages), then
''' the tests call the window's commands as the program does after a passed check. Modal dialogs
''' are answered by WhenShown, from a timer that runs inside the dialog's message loop.
''' </summary>
Friend Module ExplorerWindow

    Private Const Hidden As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public

    Friend Function Open() As ProjectExplorer
        Dim explorer As New ProjectExplorer()
        CType(Field(explorer, "_planViewForm"), Evriria.Windows.Forms.ChildFormBase).Show(CType(Field(explorer, "_tabPage1"), Control))
        CType(Field(explorer, "_alongViewForm"), Evriria.Windows.Forms.ChildFormBase).Show(CType(Field(explorer, "_tabPage2"), Control))
        CType(Field(explorer, "_acrossViewForm"), Evriria.Windows.Forms.ChildFormBase).Show(CType(Field(explorer, "_tabPage3"), Control))
        For Each page As FieldInfo In GetType(ProjectExplorer).GetFields(Hidden)
            If GetType(WizardPageFormBase).IsAssignableFrom(page.FieldType) Then page.SetValue(explorer, Activator.CreateInstance(page.FieldType))
        Next
        Return explorer
    End Function

    Friend Function Field(ByVal explorer As ProjectExplorer, ByVal name As String) As Object
        Return GetType(ProjectExplorer).GetField(name, Hidden).GetValue(explorer)
    End Function

    ''' <summary>
    ''' Calls one of the window's own (private) methods.
    ''' </summary>
    Friend Function Command(ByVal explorer As ProjectExplorer, ByVal name As String, ParamArray args() As Object) As Object
        Dim types() As Type = Array.ConvertAll(args, Function(a) a.GetType())
        Return GetType(ProjectExplorer).GetMethod(name, Hidden, Nothing, types, Nothing).Invoke(explorer, args)
    End Function

    ''' <summary>
    ''' Clicks a button of a dialog, found by its name.
    ''' </summary>
    Friend Sub Press(ByVal dialog As Form, ByVal buttonName As String)
        CType(dialog.GetType().GetProperty(buttonName, Hidden).GetValue(dialog), Button).PerformClick()
    End Sub

    ''' <summary>
    ''' The next time a form of type T opens, answer does what the user would.
    ''' </summary>
    Friend Sub WhenShown(Of T As Form)(ByVal answer As Action(Of T))
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   For Each open As Form In Application.OpenForms
                                       If TypeOf open Is T AndAlso open.Visible Then
                                           timer.Stop()
                                           answer(CType(open, T))
                                           Return
                                       End If
                                   Next
                               End Sub
        timer.Start()
    End Sub

End Module
