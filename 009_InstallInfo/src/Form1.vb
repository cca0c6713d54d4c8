' Hides the form on load and, when exactly one command-line argument is passed, records it with
' quotes stripped as an install path in an info.xml file under the all-users application data
' folder, then closes. Any exception also just closes the form, so a failure leaves no message.
Imports System
Imports System.Text
Imports System.Windows.Forms
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Xml


Public Class Form1


    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Visible = False

            Dim commonDir as string = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
            Dim commonTPdir As String = commonDir + "\Northwind Devices\DraleZa\Common\"

            Dim arguments As String() = System.Environment.GetCommandLineArgs
            ' Index 0 holds the executable path, so a length of 2 means one user argument; any
            ' other count writes nothing.
            If arguments.Length = 2 Then

                'Look to see if the argument has quotes in it, remove them if it does
                Dim path As String = arguments(1)
                ' Chr(34) is the double quote, so "C:\App Dir" becomes C:\App Dir.
                path = Replace(path, Chr(34), "")

                ' create an xml document
                Dim infoXmlDoc As XmlDocument = New XmlDocument

                ' create the root element {information}
                Dim informationNode As XmlNode = infoXmlDoc.CreateElement("information")
                infoXmlDoc.AppendChild(informationNode)

                Dim installPathNode As XmlNode = infoXmlDoc.CreateElement("installpath")
                installPathNode.InnerText = path
                informationNode.AppendChild(installPathNode)


                'Create the folder if needed and remove the original file if it's there
                If Not Directory.Exists(commonTPdir) Then
                    Directory.CreateDirectory(commonTPdir)
                End If
                ' Deleting any earlier copy leaves only the new document in the file.
                If File.Exists(commonTPdir + "\info.xml") Then
                    File.Delete(commonTPdir + "\info.xml")
                End If

                ' UTF8Encoding(False) writes UTF-8 without a byte-order mark.
                Dim textWriter As XmlTextWriter = New XmlTextWriter(commonTPdir + "\info.xml", New UTF8Encoding(False))

                infoXmlDoc.Save(textwriter)
                textwriter.WriteEndDocument()
                textwriter.Close()
            End If

            ' Closing the startup form ends the program, so no window is ever shown.
            Me.Close()

        Catch ex As Exception
            Me.Close()
        End Try

    End Sub

End Class
