' Reads and edits XML configuration files. LoadParam reads any named file into a DataSet as UTF-8.
' The two editing methods load the file named by EXPERT, resolved against the current directory,
' then set or add one child element under the root "config" element and save to the same file.
' Both editors dereference "config" directly, so a file without that element raises an exception.
Option Strict On
Option Explicit On 

Imports System
Imports System.Text
Imports System.IO
Imports System.Data
Imports System.Xml

Public Class XMLConnecter

	Public Const EXPERT As String = "expert.config"
       Public Const EXPERT_OFFICE As String = "expert.office.config"

       Public Shared Function LoadParam(ByVal XMLFileName As String) As DataSet
           Dim lret As New DataSet
           Try
               ' The Using block closes the reader even when ReadXml throws.
               Using sr As New StreamReader(XMLFileName, Encoding.UTF8)
                   lret.ReadXml(sr)
                   sr.Close()
               End Using
           Catch ex As Exception
               Throw ex
           End Try
           Return lret
       End Function

       Public Shared Sub ChangePriceSetting(ByVal value As String)
           Dim xml As XmlDocument = New XmlDocument()
           xml.XmlResolver = Nothing
           xml.Load(EXPERT)
           ' The first FlagPrice child of config is used; if there is none, an empty element is
           ' appended so the value can still be set.
           Dim node As XmlNode = xml("config")("FlagPrice")
           If (node Is Nothing) Then
               node = xml.CreateElement("FlagPrice")
               xml("config").AppendChild(node)
           End If
           node.InnerText = value
           xml.Save(EXPERT)
       End Sub


       Public Shared Sub ChangeExpertConfig(ByVal sNodeName As String, _
       ByVal sComment As String, _
       ByVal sValue As String)
           Dim xml As New XmlDocument
           Try
               xml.XmlResolver = Nothing
               ' Whitespace is kept so the saved file retains its layout; the InnerXml round-trip
               ' below replaces every occurrence of one character with two ordinary spaces and
               ' reparses the document.
               xml.PreserveWhitespace = True
               xml.Load(EXPERT)
               xml.InnerXml = xml.InnerXml.Replace("　", "  ")
               Dim node As XmlNode = xml.Item("config").Item(sNodeName)
               If node Is Nothing Then
                   With xml.Item("config")
                       ' A new setting is written as an indented comment, then the element, then a
                       ' line break. For example, sNodeName "Foo" with sComment "bar" adds an
                       ' indented bar comment line followed by an indented Foo element.
                       .AppendChild(xml.CreateWhitespace(vbCrLf & _
                       "  "))
                       .AppendChild(xml.CreateComment(" " & sComment & " "))
                       .AppendChild(xml.CreateWhitespace(vbCrLf & _
                       "  "))
                       node = xml.CreateElement(sNodeName)
                       .AppendChild(node)
                       .AppendChild(xml.CreateWhitespace(vbCrLf))
                   End With
               End If
			node.InnerText = sValue
			Try
				xml.Save(EXPERT)
			Catch ex As Exception
				Throw
			End Try
		Catch ex As Exception
			Throw ex
		Finally
			xml.PreserveWhitespace = False
		End Try
	End Sub

End Class
