Partial Class Ruler
    Inherits System.Windows.Forms.Control

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    '---------------------------------------------------------------------------
    'REQUIRED BY DESIGNER
    '---------------------------------------------------------------------------
    Private components As System.ComponentModel.IContainer

    '---------------------------------------------------------------------------
    'Required by the Component Designer.
    'Can be modified using the Component Designer.  Do not modify using the
    'code editor.
    '---------------------------------------------------------------------------
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub

End Class
