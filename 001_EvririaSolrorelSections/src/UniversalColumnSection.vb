Imports System.Xml.Serialization
Imports System.Xml.Schema

#Region " Section class "
''' <summary>
''' Column counterpart of UniversalBeamSection, adding nothing to UniversalSection.
''' </summary>
Public Class UniversalColumnSection
	Inherits Evriria.Solrorel.Sections.UniversalSection
End Class
#End Region
