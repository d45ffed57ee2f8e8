' Adds to the resource-backed Literals class the texts the ETL editor shows. Each property reads
' its text through the shared ResourceManager, using a key equal to its own name. The
' resourceCulture field, shared by every part of the partial class, chooses the language. A key
' absent from the resources makes GetString return Nothing instead of throwing, so a mistyped key
' shows up as missing text rather than as an error.
Namespace Language
''' <summary>
''' Keys the ETL editor (its tree nodes, panels, views and file tabs) reads; their texts stand in Literals.resx.
''' </summary>
Partial Public Class Literals


    Public Shared ReadOnly Property Sources() As String
        Get
            ' The lookup is tied to the quoted key, not to the property name. Renaming the
            ' property alone keeps working, but the key and the resx entry must change together.
            Return ResourceManager.GetString("Sources", resourceCulture)
        End Get
    End Property


    ''' <summary>
    ''' DataSources and Sources are separate keys, so each text can be translated on its own.
    ''' </summary>
    Public Shared ReadOnly Property DataSources() As String
        Get
            Return ResourceManager.GetString("DataSources", resourceCulture)
        End Get
    End Property


    Public Shared ReadOnly Property ShowRelationValues() As String
        Get
            Return ResourceManager.GetString("ShowRelationValues", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ShowStatistics() As String
        Get
            Return ResourceManager.GetString("ShowStatistics", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ShowValuesParenthesesOnlyThousandRows() As String
        Get
            Return ResourceManager.GetString("ShowValuesParenthesesOnlyThousandRows", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Storage() As String
        Get
            Return ResourceManager.GetString("Storage", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' Inside Literals, an unqualified Table refers to this shared string property, so any code
    ''' placed in this class that means a table type must qualify it.
    ''' </summary>
    Public Shared ReadOnly Property Table() As String
        Get
            Return ResourceManager.GetString("Table", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property TablesSizes() As String
        Get
            Return ResourceManager.GetString("TablesSizes", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property TheAssistantSaidColon() As String
        Get
            Return ResourceManager.GetString("TheAssistantSaidColon", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' The resource text is returned as stored. Any placeholders it holds are filled by the caller,
    ''' not here.
    ''' </summary>
    Public Shared ReadOnly Property TheColumnParameterIsNotFoundTheQuery() As String
        Get
            Return ResourceManager.GetString("TheColumnParameterIsNotFoundTheQuery", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ParameterParenthesesLineParameter() As String
        Get
            Return ResourceManager.GetString("ParameterParenthesesLineParameter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ShowSql() As String
        Get
            Return ResourceManager.GetString("ShowSql", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ShowWarnings() As String
        Get
            Return ResourceManager.GetString("ShowWarnings", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SqlEditor() As String
        Get
            Return ResourceManager.GetString("SqlEditor", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Statistics() As String
        Get
            Return ResourceManager.GetString("Statistics", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property StatisticsOfTheResult() As String
        Get
            Return ResourceManager.GetString("StatisticsOfTheResult", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SubjectColon() As String
        Get
            Return ResourceManager.GetString("SubjectColon", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property TemporaryParameter() As String
        Get
            Return ResourceManager.GetString("TemporaryParameter", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' Declared as a property with the same name as the execute-query actions elsewhere. It only
    ''' returns the caption text.
    ''' </summary>
    Public Shared ReadOnly Property ExecuteQuery() As String
        Get
            Return ResourceManager.GetString("ExecuteQuery", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Test() As String
        Get
            Return ResourceManager.GetString("Test", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' Nothing is cached in these properties: each read calls GetString again with the current
    ''' resourceCulture, so a culture change applies on the next read.
    ''' </summary>
    Public Shared ReadOnly Property ViewFullSkill() As String
        Get
            Return ResourceManager.GetString("ViewFullSkill", resourceCulture)
        End Get
    End Property

End Class
End Namespace
