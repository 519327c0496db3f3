Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports Evriria.Drawing
Imports Evriria.Solrorel.Design.Controls
Imports Evriria.Solrorel.Design.Projects
Imports Evriria.Solrorel.Sections


Partial Class AcrossView
    Inherits ViewFormBase


#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'dsu
        '
        Me.dsu.BackColor = System.Drawing.Color.FromArgb(CType(216, Byte), CType(228, Byte), CType(248, Byte))
        '
        'AcrossView
        '
        Me.ClientSize = New System.Drawing.Size(292, 266)
        Me.Name = "AcrossView"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
