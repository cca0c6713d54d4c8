' Lists the lang_* files in the Language folder beside the running assembly, storing each file
' name and its root element's Type attribute in m_sLanguages.
Option Strict Off
Option Explicit On

Namespace TurningPoint
Partial Public Class frmSettings
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Gets a list of Langs found in the lang_* files
	''' </summary>
	''' <remarks></remarks>
	Private Sub GetLanguages()

		Dim settingsPath As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Example Software\TurningPoint"
		Dim TPProgramLocation As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)
		Dim langPath As String = TPProgramLocation & "\Language"
		Dim xmlLang As New System.Xml.XmlDocument
		Dim xElement As System.Xml.XmlElement

		'' Get the language files
		If System.IO.Directory.Exists(langPath) Then
			Dim LangFiles() As String
			LangFiles = System.IO.Directory.GetFiles(langPath, "lang_*")
			Dim x As Integer
			' With no matching files UBound is -1, the loop never runs, and m_sLanguages is left
			' with one empty entry.
			ReDim m_sLanguages(0)
			For x = 0 To UBound(LangFiles)
				ReDim Preserve m_sLanguages(x)
				m_sLanguages(x).FileName = System.IO.Path.GetFileName(LangFiles(x))
				Try
					xmlLang.Load(LangFiles(x))
					'Language type attribute
					m_sLanguages(x).Language = xmlLang.DocumentElement.GetAttribute("Type")
				Catch ex As Exception
					' A file that fails to load or parse keeps its file name but gets an empty
					' language.
					m_sLanguages(x).Language = ""
				End Try
			Next
		End If

		xmlLang = Nothing
		xElement = Nothing

	End Sub

	Private Function IsValid(ByVal SettingName As String, Optional ByVal SettingType As SettingTypes = SettingTypes.PresentationSettings) As Boolean

	End Function

End Class
End Namespace
