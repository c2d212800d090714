Option Explicit On

''' <summary>
''' Holds a GUID string and a name, set once by the constructor and read back through GuidStr and
''' NameStr; neither can be changed afterwards.
''' </summary>
Public Class clsListItem
	Private ProjectGuid As String
	Private ProjectName As String

	Sub New(ByVal strGuid As String, ByVal strName As String)
		ProjectGuid = strGuid
		ProjectName = strName
	End Sub

	Public ReadOnly Property GuidStr() As String
		Get
			Return (ProjectGuid)
		End Get
	End Property

	Public ReadOnly Property NameStr() As String
		Get
			Return (ProjectName)
		End Get
	End Property
End Class
