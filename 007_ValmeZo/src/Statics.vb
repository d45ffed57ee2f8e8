Imports Sydadex.Sql

Public Class Statics
	Public Const vbNbsp = ChrW(160)

	Public Shared ReadOnly SystemMail As ISystemMail = CurrentDomain.CreateConcreteType(Of ISystemMail)()
	Public Shared ReadOnly OperatingSystem As IOperatingSystem = CurrentDomain.CreateConcreteType(Of IOperatingSystem)()
	Public Shared ReadOnly Keyboard As IKeyboard = CurrentDomain.CreateConcreteType(Of IKeyboard)()
	Public Shared ReadOnly Property PrintableReportService As IPrintableReportService = CurrentDomain.CreateConcreteType(Of IPrintableReportService)()
	Public Shared ReadOnly MarkdownConverter As IMarkdownConverter = CurrentDomain.CreateConcreteType(Of IMarkdownConverter)()
	Public Shared ReadOnly Translate As ITranslate = CurrentDomain.CreateConcreteType(Of ITranslate)()
End Class
