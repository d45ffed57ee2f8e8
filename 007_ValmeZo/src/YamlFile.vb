' Holds a document split into a YAML header dictionary and the remaining body text. Every file and
' text constructor funnels into the dictionary-and-content one: it reads the text, parses the
' header into the dictionary and strips the header from the content. Values are read and added
' through the dictionary, and ToString reassembles header and body.
Option Strict On
Option Explicit On
Option Infer On

Imports System
Imports System.Collections.Generic
Imports System.IO
Imports Sydadex.Sql
Imports System.Text

Public Class YamlFile
	Public ReadOnly Property Dictionary As New YamlDictionary
	Public ReadOnly Property Content As String

	Public Sub New(file As FileLocation)
		MyClass.New(file.ReadAllText)
	End Sub

	Public Sub New(file As FileInfo)
		MyClass.New(file.ReadAllText)
	End Sub

	Public Sub New(content As String)
		' A Nothing text gives Nothing for both header and content through the null-conditional.
		MyClass.New(New YamlDictionary(content?.YamlHeader), content?.RemoveYamlHeader)
	End Sub

	Public Sub New(dic As YamlDictionary, content As String)
		Me.Dictionary = dic
		Me.Content = content
	End Sub

	Public Function GetString(key As String) As String
		Return Me.GetValue(Of String)(key, Nothing)
	End Function

	Public Function GetValue(Of T)(key As String, Optional defaultValue As T = Nothing) As T
		Return Me.Dictionary.GetValue(key, defaultValue)
	End Function

    Public Overloads Sub AddYamlValue(Of T)(key As String, value As T)
        Me.Dictionary.AddYamlValue(key, value)
    End Sub

    Public Overrides Function ToString() As String
        Dim rta As New StringBuilder
        rta.AppendLineIfNotNull(Me.Dictionary?.HeaderWithMarks)
        rta.AppendLineIfNotNull(Me.Content?.TrimAllWhitespace)
        Return rta.ToString
    End Function

    Public Sub AddDeviceInformation()
		Me.AddYamlValue("VersionInfo", EntryAssembly.LongDescription)
		Me.AddYamlValue("ComputerName", Device.ComputerName)
		Me.AddYamlValue("UserName", Device.UserName)
		Me.AddYamlValue("OperatingSystem", OperatingSystem?.FullName)
		Me.AddYamlValue("NetFrameworkVersion", OperatingSystem?.NetFrameworkVersion)
		' The current date is left out under test, so output stays independent of the clock.
		If Not CurrentDomain.IsTesting Then Me.AddYamlValue("CurrentDate", DateTime.Now)
	End Sub

End Class
