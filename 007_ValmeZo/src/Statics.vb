' Holds a non-breaking-space constant and process-wide service instances. Each instance is
' resolved once, when the module is initialised, through CurrentDomain.CreateConcreteType.
Imports Sydadex.Sql

Public Module Statics
	''' <summary>
	''' ChrW(160) is the Unicode non-breaking space.
	''' </summary>
	Public Const vbNbsp = ChrW(160)

	Public ReadOnly SystemMail As ISystemMail = CurrentDomain.CreateConcreteType(Of ISystemMail)()
	Public ReadOnly OperatingSystem As IOperatingSystem = CurrentDomain.CreateConcreteType(Of IOperatingSystem)()
	Public ReadOnly Keyboard As IKeyboard = CurrentDomain.CreateConcreteType(Of IKeyboard)()
	''' <summary>
	''' This member is a read-only auto-property rather than a field, but it is initialised the same
	''' way, once.
	''' </summary>
	Public ReadOnly Property PrintableReportService As IPrintableReportService = CurrentDomain.CreateConcreteType(Of IPrintableReportService)()
	Public ReadOnly MarkdownConverter As IMarkdownConverter = CurrentDomain.CreateConcreteType(Of IMarkdownConverter)()
	Public ReadOnly Translate As ITranslate = CurrentDomain.CreateConcreteType(Of ITranslate)()
End Module
