Imports System.ComponentModel

''' <summary>
''' Lookup is 0, the default; each Description is the member name in uppercase.
''' </summary>
Public Enum JoinSubType
	<Description("LOOKUP")>
	Lookup
	<Description("MULTI")>
       Multi
       <Description("FILTER")>
       Filter
       ''' <summary>
       ''' A plain join, written without a subtype keyword.
       ''' </summary>
       <Description("")>
       JoinFlavour
End Enum
