Imports System.Runtime.InteropServices

''' <summary>
''' Stand-in for the outside licence component SolrorelReg.clsGenCodes, which works out the licence
''' code for a machine's licence key and cannot be had here. It behaves as the component does on a
''' machine where it is not installed: asking it for a code fails with "Class not registered". It
''' makes no code and no key, so nothing passes the licence check with it.
''' </summary>
Public Class clsGenCodes

	''' <summary>
	''' The HRESULT COM gives for a component that is not installed (REGDB_E_CLASSNOTREG).
	''' </summary>
	Private Const CLASS_NOT_REGISTERED As Integer = &H80040154

	''' <summary>
	''' Would return the licence code of the program for the licence key; always throws, as the
	''' component is not installed.
	''' </summary>
	Public Function GetLicenceCode(ByVal programId As Integer, ByVal licenceKey As String) As String
		Throw New COMException("Class not registered: the licence component SolrorelReg.clsGenCodes is not installed.", CLASS_NOT_REGISTERED)
	End Function

End Class
