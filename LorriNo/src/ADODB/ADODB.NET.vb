' Declares a few ADO COM types locally with ComImport and TypeIdentifier, so that code can use the
' Error and Connection15 interfaces and the cursor enums through GUID-based type equivalence
' instead of a full ADO interop reference. Only the members declared here are reachable through
' these types.
Imports LorriNo
Imports Microsoft.VisualBasic
Imports System
Imports System.Reflection
Imports System.Runtime.InteropServices

Namespace Global.ADODB
	<Guid("00000500-0000-0010-8000-00AA006D2EA4"), DefaultMember("Description"), TypeIdentifier(), ComImport()> _
	Public Interface [Error]
		<DispId(0)> ReadOnly Property Description() As String
	End Interface

	<Guid("0000052F-0000-0010-8000-00AA006D2EA4"), TypeIdentifier("2a75196c-d9eb-4129-b803-931327f72d5c", "ADODB.CursorLocationEnum")> _
	Public Enum CursorLocationEnum
		adUseClient = 3
		''' <summary>
		''' adUseClientBatch shares the value 3 with adUseClient, so the two compare equal and
		''' convert to the same number.
		''' </summary>
		adUseClientBatch = 3
		adUseNone = 1
		adUseServer = 2

	End Enum

	<Guid("0000051B-0000-0010-8000-00AA006D2EA4"), TypeIdentifier("2a75196c-d9eb-4129-b803-931327f72d5c", "ADODB.CursorTypeEnum")> _
	Public Enum CursorTypeEnum
		adOpenDynamic = 2
		adOpenForwardOnly = 0
		adOpenKeyset = 1
		adOpenStatic = 3
		adOpenUnspecified = -1

	End Enum

	<Guid("00000515-0000-0010-8000-00AA006D2EA4"), DefaultMember("ConnectionString"), TypeIdentifier(), ComImport()> _
	Public Interface Connection15
		Inherits _ADO
		<DispId(0)> Property ConnectionString() As String
	End Interface

End Namespace
