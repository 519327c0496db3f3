Imports System.IO
Imports System.Reflection
Imports System.Runtime.CompilerServices

''' <summary>
''' The main window, which owns the wizard and the dialogs, reads its data beside the executable
''' (Application.StartupPath), and under the test host that is the SDK's folder. So a test that
''' needs it runs its body in a process of this test executable, started from the test folder
''' where the sections catalogue and the stand-ins lie: InOwnProcess starts it and checks that the
''' body passed there. Main runs the named test in that process.
''' </summary>
Public Module TestProcess

    Public Function Main(ByVal args() As String) As Integer
        Dim names() As String = args(0).Split("|"c)
        Dim testClass As Type = GetType(TestProcess).Assembly.GetType(names(0))
        Try
            testClass.GetMethod(names(1)).Invoke(Activator.CreateInstance(testClass), Nothing)
            Return 0
        Catch ex As TargetInvocationException
            Console.WriteLine(ex.InnerException.ToString())
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' True inside the test's own process, where the body goes on. In the test host it runs the
    ''' calling test in its own process, asserts that it passed and answers False.
    ''' </summary>
    Public Function InOwnProcess(ByVal testClass As Type, <CallerMemberName> Optional ByVal testName As String = "") As Boolean
        If Assembly.GetEntryAssembly() Is GetType(TestProcess).Assembly Then Return True

        Dim testExecutable As String = New Uri(GetType(TestProcess).Assembly.CodeBase).LocalPath
        Dim start As New ProcessStartInfo("mono", "--debug """ & testExecutable & """ """ & testClass.FullName & "|" & testName & """")
        start.WorkingDirectory = Path.GetDirectoryName(testExecutable)
        start.UseShellExecute = False
        start.RedirectStandardOutput = True
        Using child As Process = Process.Start(start)
            Dim output As Threading.Tasks.Task(Of String) = child.StandardOutput.ReadToEndAsync()
            If Not child.WaitForExit(120000) Then child.Kill()
            Assert.True(child.HasExited AndAlso child.ExitCode = 0, output.Result)
        End Using
        Return False
    End Function

End Module
