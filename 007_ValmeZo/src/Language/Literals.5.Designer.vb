Namespace Language
'''<summary>
'''  Clase de recurso fuertemente tipado, para buscar cadenas traducidas, etc.
'''</summary>
Partial Public Class Literals
    
    '''<summary>
    '''  Busca una cadena traducida similar a Abrir el programador de tareas de Windows.
    '''</summary>
    Public Shared ReadOnly Property OpenWindowsTaskScheduler() As String
        Get
            Return ResourceManager.GetString("OpenWindowsTaskScheduler", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Sistema operativo:.
    '''</summary>
    Public Shared ReadOnly Property OperatingSystemColonParameter() As String
        Get
            Return ResourceManager.GetString("OperatingSystemColonParameter", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Gestor de operaciones.
    '''</summary>
    Public Shared ReadOnly Property OperationsManager() As String
        Get
            Return ResourceManager.GetString("OperationsManager", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Opciones.
    '''</summary>
    Public Shared ReadOnly Property Options() As String
        Get
            Return ResourceManager.GetString("Options", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a OPCIONES.
    '''</summary>
    Public Shared ReadOnly Property OptionsUpperCase() As String
        Get
            Return ResourceManager.GetString("OptionsUpperCase", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Orquestación.
    '''</summary>
    Public Shared ReadOnly Property Orchestration() As String
        Get
            Return ResourceManager.GetString("Orchestration", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a ORDER BY.
    '''</summary>
    Public Shared ReadOnly Property OrderByNotLocalized() As String
        Get
            Return ResourceManager.GetString("OrderByNotLocalized", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Orientación:.
    '''</summary>
    Public Shared ReadOnly Property OrientationColon() As String
        Get
            Return ResourceManager.GetString("OrientationColon", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Nombre original:.
    '''</summary>
    Public Shared ReadOnly Property OriginalNameColon() As String
        Get
            Return ResourceManager.GetString("OriginalNameColon", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a o.
    '''</summary>
    Public Shared ReadOnly Property OrLowerCase() As String
        Get
            Return ResourceManager.GetString("OrLowerCase", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Otros.
    '''</summary>
    Public Shared ReadOnly Property Others() As String
        Get
            Return ResourceManager.GetString("Others", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a En caso contrario, se creará una copia del documento.
    '''</summary>
    Public Shared ReadOnly Property OtherwiseACopyOfTheDocumentWillBeCreated() As String
        Get
            Return ResourceManager.GetString("OtherwiseACopyOfTheDocumentWillBeCreated", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Que no vengan en la lista.
    '''</summary>
    Public Shared ReadOnly Property OutOfTheList() As String
        Get
            Return ResourceManager.GetString("OutOfTheList", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Fuera de la subconsulta.
    '''</summary>
    Public Shared ReadOnly Property OutsideTheSubquery() As String
        Get
            Return ResourceManager.GetString("OutsideTheSubquery", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Propietario.
    '''</summary>
    Public Shared ReadOnly Property Owner() As String
        Get
            Return ResourceManager.GetString("Owner", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Propietario:.
    '''</summary>
    Public Shared ReadOnly Property OwnerColon() As String
        Get
            Return ResourceManager.GetString("OwnerColon", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Configuración.
    '''</summary>
    Public Shared ReadOnly Property PageConfig() As String
        Get
            Return ResourceManager.GetString("PageConfig", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Panel.
    '''</summary>
    Public Shared ReadOnly Property Panel() As String
        Get
            Return ResourceManager.GetString("Panel", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Parámetro.
    '''</summary>
    Public Shared ReadOnly Property PanelParameter() As String
        Get
            Return ResourceManager.GetString("PanelParameter", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Propiedades de panel.
    '''</summary>
    Public Shared ReadOnly Property PanelProperties() As String
        Get
            Return ResourceManager.GetString("PanelProperties", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Consulta de panel.
    '''</summary>
    Public Shared ReadOnly Property PanelQuery() As String
        Get
            Return ResourceManager.GetString("PanelQuery", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a FIN DE EJECUCIÓN EN PARALELO.
    '''</summary>
    Public Shared ReadOnly Property ParallelExecutionEnds() As String
        Get
            Return ResourceManager.GetString("ParallelExecutionEnds", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Ejecución paralela (Parameter).
    '''</summary>
    Public Shared ReadOnly Property ParallelExecutionParenthesesParameterActions() As String
        Get
            Return ResourceManager.GetString("ParallelExecutionParenthesesParameterActions", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Parámetro.
    '''</summary>
    Public Shared ReadOnly Property Parameter() As String
        Get
            Return ResourceManager.GetString("Parameter", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Acumulado.
    '''</summary>
    Public Shared ReadOnly Property ParameterAccumulated() As String
        Get
            Return ResourceManager.GetString("ParameterAccumulated", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ParameterAgo() As String
        Get
            Return ResourceManager.GetString("ParameterAgo", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Parámetro ya existe. ¿Quiere reemplazarlo?.
    '''</summary>
    Public Shared ReadOnly Property ParameterAlreadyExistsAskWantReplaceIt() As String
        Get
            Return ResourceManager.GetString("ParameterAlreadyExistsAskWantReplaceIt", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Parámetro y parámetro.
    '''</summary>
    Public Shared ReadOnly Property ParameterAndParameter() As String
        Get
            Return ResourceManager.GetString("ParameterAndParameter", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Parámetro: Parámetro veces leído.
    '''</summary>
    Public Shared ReadOnly Property ParameterBetweenQuotesColonParameterTimesRead() As String
        Get
            Return ResourceManager.GetString("ParameterBetweenQuotesColonParameterTimesRead", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Parámetro se elimina correctamente.
    '''</summary>
    Public Shared ReadOnly Property ParameterBetweenQuotesDeletesSuccessfully() As String
        Get
            Return ResourceManager.GetString("ParameterBetweenQuotesDeletesSuccessfully", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Parámetro no soporta credenciales de tipo Parámetro.
    '''</summary>
    Public Shared ReadOnly Property ParameterBetweenQuotesDoesNotSupportCredentialsOfTypeParameterBetweenQuotes() As String
        Get
            Return ResourceManager.GetString("ParameterBetweenQuotesDoesNotSupportCredentialsOfTypeParameterBetweenQuotes", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Parámetro ha sido retirado de la lista.
    '''</summary>
    Public Shared ReadOnly Property ParameterBetweenQuotesHasBeenRemovedFromTheList() As String
        Get
            Return ResourceManager.GetString("ParameterBetweenQuotesHasBeenRemovedFromTheList", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Parámetro no se ha configurado en las propiedades del proyecto.
    '''</summary>
    Public Shared ReadOnly Property ParameterBetweenQuotesHasNotBeenConfiguredInTheProjectProperties() As String
        Get
            Return ResourceManager.GetString("ParameterBetweenQuotesHasNotBeenConfiguredInTheProjectProperties", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Parámetro no es una localización válida.
    '''</summary>
    Public Shared ReadOnly Property ParameterBetweenQuotesIsNotAValidLocation() As String
        Get
            Return ResourceManager.GetString("ParameterBetweenQuotesIsNotAValidLocation", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Parámetro no es un usuario válido.
    '''</summary>
    Public Shared ReadOnly Property ParameterBetweenQuotesIsNotAValidUser() As String
        Get
            Return ResourceManager.GetString("ParameterBetweenQuotesIsNotAValidUser", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Parámetro verificado correctamente.
    '''</summary>
    Public Shared ReadOnly Property ParameterBetweenQuotesSuccessfullyVerified() As String
        Get
            Return ResourceManager.GetString("ParameterBetweenQuotesSuccessfullyVerified", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Rutas cacheables.
    '''</summary>
    Public Shared ReadOnly Property ParameterCacheablePaths() As String
        Get
            Return ResourceManager.GetString("ParameterCacheablePaths", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Parámetro:.
    '''</summary>
    Public Shared ReadOnly Property ParameterColon() As String
        Get
            Return ResourceManager.GetString("ParameterColon", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Parámetro columnas.
    '''</summary>
    Public Shared ReadOnly Property ParameterColumns() As String
        Get
            Return ResourceManager.GetString("ParameterColumns", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Parámetro recuento.
    '''</summary>
    Public Shared ReadOnly Property ParameterCount() As String
        Get
            Return ResourceManager.GetString("ParameterCount", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Se han encontrado Parámetro combinaciones distintas.
    '''</summary>
    Public Shared ReadOnly Property ParameterDifferentCombinationsHaveBeenFound() As String
        Get
            Return ResourceManager.GetString("ParameterDifferentCombinationsHaveBeenFound", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Vacío.
    '''</summary>
    Public Shared ReadOnly Property ParameterEmpty() As String
        Get
            Return ResourceManager.GetString("ParameterEmpty", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Filtrado por Parámetro.
    '''</summary>
    Public Shared ReadOnly Property ParameterFilteredByParameter() As String
        Get
            Return ResourceManager.GetString("ParameterFilteredByParameter", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Se ha accedido correctamente a Parámetro.
    '''</summary>
    Public Shared ReadOnly Property ParameterHasBeenAccessedSuccessfully() As String
        Get
            Return ResourceManager.GetString("ParameterHasBeenAccessedSuccessfully", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Parámetro es una dot net tool: debe declarar su nombre de publicación en un ItemGroup Parámetro..
    '''</summary>
    Public Shared ReadOnly Property ParameterIsADotNetToolColonItMustDeclareItsPublicationNameInAnItemGroupParameter() As String
        Get
            Return ResourceManager.GetString("ParameterIsADotNetToolColonItMustDeclareItsPublicationNameInAnItemGroupParameter", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Parámetro no está documentado.
    '''</summary>
    Public Shared ReadOnly Property ParameterIsNotDocumented() As String
        Get
            Return ResourceManager.GetString("ParameterIsNotDocumented", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Parámetro (Parámetro) no está soportado en este motor.
    '''</summary>
    Public Shared ReadOnly Property ParameterIsNotSupportedInThisEngineParameterBetweenParentheses() As String
        Get
            Return ResourceManager.GetString("ParameterIsNotSupportedInThisEngineParameterBetweenParentheses", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Parámetro está actualizado.
    '''</summary>
    Public Shared ReadOnly Property ParameterIsUpdated() As String
        Get
            Return ResourceManager.GetString("ParameterIsUpdated", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Elemento de negocio parametrizable.
    '''</summary>
    Public Shared ReadOnly Property ParameterizableBusinessItem() As String
        Get
            Return ResourceManager.GetString("ParameterizableBusinessItem", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Ensamblados cargados (Parámetro Mb):.
    '''</summary>
    Public Shared ReadOnly Property ParameterLoadedAssembliesParenthesesParameterMb() As String
        Get
            Return ResourceManager.GetString("ParameterLoadedAssembliesParenthesesParameterMb", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Parámetro manual.
    '''</summary>
    Public Shared ReadOnly Property ParameterManual() As String
        Get
            Return ResourceManager.GetString("ParameterManual", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Parámetro debe corresponderse a una ruta local (absoluta o relativa).
    '''</summary>
    Public Shared ReadOnly Property ParameterMustCorrespondToALocalPathAbsoluteOrRelativeParameterBetweenQuotes() As String
        Get
            Return ResourceManager.GetString("ParameterMustCorrespondToALocalPathAbsoluteOrRelativeParameterBetweenQuotes", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a El parámetro con nombre esta mal formado. El nombre no puede contener espacios.
    '''</summary>
    Public Shared ReadOnly Property ParameterNameWithSpacesExceptionMessage() As String
        Get
            Return ResourceManager.GetString("ParameterNameWithSpacesExceptionMessage", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Parámetro no está definido.
    '''</summary>
    Public Shared ReadOnly Property ParameterNotDefined() As String
        Get
            Return ResourceManager.GetString("ParameterNotDefined", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Parámetro (solo lectura).
    '''</summary>
    Public Shared ReadOnly Property ParameterReadonlyBetweenSquareBrackets() As String
        Get
            Return ResourceManager.GetString("ParameterReadonlyBetweenSquareBrackets", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Registros afectados:.
    '''</summary>
    Public Shared ReadOnly Property ParameterRecordsAffected() As String
        Get
            Return ResourceManager.GetString("ParameterRecordsAffected", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Parámetro filas.
    '''</summary>
    Public Shared ReadOnly Property ParameterRows() As String
        Get
            Return ResourceManager.GetString("ParameterRows", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Parámetro filas, procesadas.
    '''</summary>
    Public Shared ReadOnly Property ParameterRowsProcessed() As String
        Get
            Return ResourceManager.GetString("ParameterRowsProcessed", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Parámetros.
    '''</summary>
    Public Shared ReadOnly Property Parameters() As String
        Get
            Return ResourceManager.GetString("Parameters", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Parámetros:.
    '''</summary>
    Public Shared ReadOnly Property ParametersColon() As String
        Get
            Return ResourceManager.GetString("ParametersColon", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Parámetros de consulta: .
    '''</summary>
    Public Shared ReadOnly Property ParametersQuery() As String
        Get
            Return ResourceManager.GetString("ParametersQuery", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Parámetro visible.
    '''</summary>
    Public Shared ReadOnly Property ParameterVisible() As String
        Get
            Return ResourceManager.GetString("ParameterVisible", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Parámetro visibles.
    '''</summary>
    Public Shared ReadOnly Property ParameterVisibles() As String
        Get
            Return ResourceManager.GetString("ParameterVisibles", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Advertencia: no hay un constructor de ViewModels registrado para el tipo de colección Parámetro.
    '''</summary>
    Public Shared ReadOnly Property ParameterWarningColonNoViewModelsConstructorRegisteredForCollectionTypeParameter() As String
        Get
            Return ResourceManager.GetString("ParameterWarningColonNoViewModelsConstructorRegisteredForCollectionTypeParameter", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Parámetro se actualizará automáticamente cuando sea necesario.
    '''</summary>
    Public Shared ReadOnly Property ParameterWillBeUpdatedAutomaticallyWhenNeedIt() As String
        Get
            Return ResourceManager.GetString("ParameterWillBeUpdatedAutomaticallyWhenNeedIt", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a No se actualizará automáticamente.
    '''</summary>
    Public Shared ReadOnly Property ParameterWillNotUpdateAutomatically() As String
        Get
            Return ResourceManager.GetString("ParameterWillNotUpdateAutomatically", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a (ninguno seleccionado).
    '''</summary>
    Public Shared ReadOnly Property ParenthesesNoneSelected() As String
        Get
            Return ResourceManager.GetString("ParenthesesNoneSelected", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a (Parámetro Ms).
    '''</summary>
    Public Shared ReadOnly Property ParenthesesParameterMs() As String
        Get
            Return ResourceManager.GetString("ParenthesesParameterMs", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Padre Id.
    '''</summary>
    Public Shared ReadOnly Property ParentId() As String
        Get
            Return ResourceManager.GetString("ParentId", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Padre id:.
    '''</summary>
    Public Shared ReadOnly Property ParentIdFieldColon() As String
        Get
            Return ResourceManager.GetString("ParentIdFieldColon", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Padre ID:.
    '''</summary>
    Public Shared ReadOnly Property ParentIdUpperCaseColon() As String
        Get
            Return ResourceManager.GetString("ParentIdUpperCaseColon", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Parquet &apos;Parámetro&apos; creado.
    '''</summary>
    Public Shared ReadOnly Property ParquetParameterBetweenQuotesCreated() As String
        Get
            Return ResourceManager.GetString("ParquetParameterBetweenQuotesCreated", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Leyendo archivos de parámetros....
    '''</summary>
    Public Shared ReadOnly Property ParsingParameterFilesElipsis() As String
        Get
            Return ResourceManager.GetString("ParsingParameterFilesElipsis", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Pasar todo a la consulta.
    '''</summary>
    Public Shared ReadOnly Property PassAllToQuery() As String
        Get
            Return ResourceManager.GetString("PassAllToQuery", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Pasar a la fórmula.
    '''</summary>
    Public Shared ReadOnly Property PassToFormula() As String
        Get
            Return ResourceManager.GetString("PassToFormula", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Pasar a la consulta.
    '''</summary>
    Public Shared ReadOnly Property PassToQuery() As String
        Get
            Return ResourceManager.GetString("PassToQuery", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Pasar a la consulta (Columna calculada).
    '''</summary>
    Public Shared ReadOnly Property PassToQueryParenthesesCalculatedColumn() As String
        Get
            Return ResourceManager.GetString("PassToQueryParenthesesCalculatedColumn", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Contraseña:.
    '''</summary>
    Public Shared ReadOnly Property PasswordColon() As String
        Get
            Return ResourceManager.GetString("PasswordColon", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Contraseña o token:.
    '''</summary>
    Public Shared ReadOnly Property PasswordOrTokenColon() As String
        Get
            Return ResourceManager.GetString("PasswordOrTokenColon", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Pegar.
    '''</summary>
    Public Shared ReadOnly Property Paste() As String
        Get
            Return ResourceManager.GetString("Paste", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Ruta.
    '''</summary>
    Public Shared ReadOnly Property Path() As String
        Get
            Return ResourceManager.GetString("Path", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Ruta o Url del catálogo:.
    '''</summary>
    Public Shared ReadOnly Property PathOrUrlOfTheCatalogColon() As String
        Get
            Return ResourceManager.GetString("PathOrUrlOfTheCatalogColon", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Esquema de carga.
    '''</summary>
    Public Shared ReadOnly Property PayloadSchema() As String
        Get
            Return ResourceManager.GetString("PayloadSchema", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Pct notnulls.
    '''</summary>
    Public Shared ReadOnly Property PctNotNulls() As String
        Get
            Return ResourceManager.GetString("PctNotNulls", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Exportación a PDF.
    '''</summary>
    Public Shared ReadOnly Property PdfExport() As String
        Get
            Return ResourceManager.GetString("PdfExport", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Pendiente.
    '''</summary>
    Public Shared ReadOnly Property Pending() As String
        Get
            Return ResourceManager.GetString("Pending", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Pendiente de bajar.
    '''</summary>
    Public Shared ReadOnly Property PendingCommitsToDownload() As String
        Get
            Return ResourceManager.GetString("PendingCommitsToDownload", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Pendiente de subir.
    '''</summary>
    Public Shared ReadOnly Property PendingCommitsToUpload() As String
        Get
            Return ResourceManager.GetString("PendingCommitsToUpload", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Porcentaje.
    '''</summary>
    Public Shared ReadOnly Property Percentage() As String
        Get
            Return ResourceManager.GetString("Percentage", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Porcentaje del total.
    '''</summary>
    Public Shared ReadOnly Property PercentageOfTheTotal() As String
        Get
            Return ResourceManager.GetString("PercentageOfTheTotal", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Porcentaje sobre el recuento total de registros.
    '''</summary>
    Public Shared ReadOnly Property PercentageOfTheTotalCountOfRecords() As String
        Get
            Return ResourceManager.GetString("PercentageOfTheTotalCountOfRecords", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Porcentaje:.
    '''</summary>
    Public Shared ReadOnly Property PercentageParameter() As String
        Get
            Return ResourceManager.GetString("PercentageParameter", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Porcentaje margen ventas A vs coste B.
    '''</summary>
    Public Shared ReadOnly Property PercentageSalesMarginAVsCostB() As String
        Get
            Return ResourceManager.GetString("PercentageSalesMarginAVsCostB", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Porcentaje variación A vs B.
    '''</summary>
    Public Shared ReadOnly Property PercentageVariationOfAVsB() As String
        Get
            Return ResourceManager.GetString("PercentageVariationOfAVsB", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Percentil.
    '''</summary>
    Public Shared ReadOnly Property Percentile() As String
        Get
            Return ResourceManager.GetString("Percentile", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Realizada inserción masiva en Parámetro:.
    '''</summary>
    Public Shared ReadOnly Property PerformedBulkInsertOnParameter() As String
        Get
            Return ResourceManager.GetString("PerformedBulkInsertOnParameter", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Realizada inserción masiva en Parámetro: Parámetro registros leidos.
    '''</summary>
    Public Shared ReadOnly Property PerformedBulkInsertonParameterParenthesesParameterReadRecords() As String
        Get
            Return ResourceManager.GetString("PerformedBulkInsertonParameterParenthesesParameterReadRecords", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a O bien está siendo utilizado por otro programa.
    '''</summary>
    Public Shared ReadOnly Property PerhapsBeingUsedByAnotherProgram() As String
        Get
            Return ResourceManager.GetString("PerhapsBeingUsedByAnotherProgram", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a O quizás ha sido movido o eliminado.
    '''</summary>
    Public Shared ReadOnly Property PerhapsHasBeenMoverOrDeleted() As String
        Get
            Return ResourceManager.GetString("PerhapsHasBeenMoverOrDeleted", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Personal Access Token (PAT).
    '''</summary>
    Public Shared ReadOnly Property PersonalAccessToken() As String
        Get
            Return ResourceManager.GetString("PersonalAccessToken", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Tarta.
    '''</summary>
    Public Shared ReadOnly Property Pie() As String
        Get
            Return ResourceManager.GetString("Pie", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a El formato tarta/mapa requiere al menos un indicador.
    '''</summary>
    Public Shared ReadOnly Property PieChartsMapsNeedAtLeastOneIndicator() As String
        Get
            Return ResourceManager.GetString("PieChartsMapsNeedAtLeastOneIndicator", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Tabla dinámica.
    '''</summary>
    Public Shared ReadOnly Property PivotTable() As String
        Get
            Return ResourceManager.GetString("PivotTable", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Por favor, espere....
    '''</summary>
    Public Shared ReadOnly Property PleaseWait() As String
        Get
            Return ResourceManager.GetString("PleaseWait", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Imagen PNG.
    '''</summary>
    Public Shared ReadOnly Property PngImage() As String
        Get
            Return ResourceManager.GetString("PngImage", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Puntuación.
    '''</summary>
    Public Shared ReadOnly Property Points() As String
        Get
            Return ResourceManager.GetString("Points", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Desviación típica poblacional.
    '''</summary>
    Public Shared ReadOnly Property PopulationStandardDeviation() As String
        Get
            Return ResourceManager.GetString("PopulationStandardDeviation", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Varianza poblacional.
    '''</summary>
    Public Shared ReadOnly Property PopulationVariance() As String
        Get
            Return ResourceManager.GetString("PopulationVariance", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Ventana emergente.
    '''</summary>
    Public Shared ReadOnly Property PopupWindow() As String
        Get
            Return ResourceManager.GetString("PopupWindow", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Puerto:.
    '''</summary>
    Public Shared ReadOnly Property PortColon() As String
        Get
            Return ResourceManager.GetString("PortColon", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Portuguese.
    '''</summary>
    Public Shared ReadOnly Property Portuguese() As String
        Get
            Return ResourceManager.GetString("Portuguese", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Posición.
    '''</summary>
    Public Shared ReadOnly Property Position() As String
        Get
            Return ResourceManager.GetString("Position", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Posición:.
    '''</summary>
    Public Shared ReadOnly Property PositionColon() As String
        Get
            Return ResourceManager.GetString("PositionColon", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Post call.
    '''</summary>
    Public Shared ReadOnly Property PostCall() As String
        Get
            Return ResourceManager.GetString("PostCall", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Código postproceso:.
    '''</summary>
    Public Shared ReadOnly Property PostprocessCodeColon() As String
        Get
            Return ResourceManager.GetString("PostprocessCodeColon", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Código preproceso:.
    '''</summary>
    Public Shared ReadOnly Property PreprocessCodeColon() As String
        Get
            Return ResourceManager.GetString("PreprocessCodeColon", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Vista previa:.
    '''</summary>
    Public Shared ReadOnly Property PreviewColon() As String
        Get
            Return ResourceManager.GetString("PreviewColon", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Mes anterior.
    '''</summary>
    Public Shared ReadOnly Property PreviousMonth() As String
        Get
            Return ResourceManager.GetString("PreviousMonth", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Semana anterior.
    '''</summary>
    Public Shared ReadOnly Property PreviousWeek() As String
        Get
            Return ResourceManager.GetString("PreviousWeek", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Clave primaria.
    '''</summary>
    Public Shared ReadOnly Property PrimaryKey() As String
        Get
            Return ResourceManager.GetString("PrimaryKey", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Imprimir.
    '''</summary>
    Public Shared ReadOnly Property Print() As String
        Get
            Return ResourceManager.GetString("Print", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Informe imprimible.
    '''</summary>
    Public Shared ReadOnly Property PrintableReport() As String
        Get
            Return ResourceManager.GetString("PrintableReport", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Clave privada.
    '''</summary>
    Public Shared ReadOnly Property PrivateKey() As String
        Get
            Return ResourceManager.GetString("PrivateKey", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Repos privados.
    '''</summary>
    Public Shared ReadOnly Property PrivateRepositories() As String
        Get
            Return ResourceManager.GetString("PrivateRepositories", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Hubo un problema al guardar el mensaje.
    '''</summary>
    Public Shared ReadOnly Property ProblemAddingMessage() As String
        Get
            Return ResourceManager.GetString("ProblemAddingMessage", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Hubo un problema al comprobar el parámetro: Parámetro.
    '''</summary>
    Public Shared ReadOnly Property ProblemCheckingParameterParameter() As String
        Get
            Return ResourceManager.GetString("ProblemCheckingParameterParameter", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Hubo un problema al crear la conversación.
    '''</summary>
    Public Shared ReadOnly Property ProblemCreatingConversation() As String
        Get
            Return ResourceManager.GetString("ProblemCreatingConversation", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Hubo un problema al crear la columna.
    '''</summary>
    Public Shared ReadOnly Property ProblemCreatingTheColumnInTheParquetFile() As String
        Get
            Return ResourceManager.GetString("ProblemCreatingTheColumnInTheParquetFile", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Hubo un problema al ejecutar.
    '''</summary>
    Public Shared ReadOnly Property ProblemExecuting() As String
        Get
            Return ResourceManager.GetString("ProblemExecuting", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Ha habido un problema obteniendo la propiedad &apos;Parámetro&apos; del parámetro &apos;Parámetro&apos;.
    '''</summary>
    Public Shared ReadOnly Property ProblemGettingPropertyParameterBetweenQuotesOfAParameterBetweenQuotes() As String
        Get
            Return ResourceManager.GetString("ProblemGettingPropertyParameterBetweenQuotesOfAParameterBetweenQuotes", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Hubo un problema al obtener respuesta.
    '''</summary>
    Public Shared ReadOnly Property ProblemGettingTheResponse() As String
        Get
            Return ResourceManager.GetString("ProblemGettingTheResponse", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Hemos tenido un problema al esperar su finalización.
    '''</summary>
    Public Shared ReadOnly Property ProblemWaitingForCompletion() As String
        Get
            Return ResourceManager.GetString("ProblemWaitingForCompletion", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Procedimiento.
    '''</summary>
    Public Shared ReadOnly Property Procedure() As String
        Get
            Return ResourceManager.GetString("Procedure", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Procedimiento:.
    '''</summary>
    Public Shared ReadOnly Property ProcedureColon() As String
        Get
            Return ResourceManager.GetString("ProcedureColon", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Nombre del procedimiento (incluyendo el esquema):.
    '''</summary>
    Public Shared ReadOnly Property ProcedureNameParenthesesIncludingTheSchemaColon() As String
        Get
            Return ResourceManager.GetString("ProcedureNameParenthesesIncludingTheSchemaColon", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Procedimientos.
    '''</summary>
    Public Shared ReadOnly Property Procedures() As String
        Get
            Return ResourceManager.GetString("Procedures", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Procesadas Parámetro filas....
    '''</summary>
    Public Shared ReadOnly Property ProcessedParameterRowsParameterBetweenParenthesesElipsis() As String
        Get
            Return ResourceManager.GetString("ProcessedParameterRowsParameterBetweenParenthesesElipsis", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Procesos.
    '''</summary>
    Public Shared ReadOnly Property Processes() As String
        Get
            Return ResourceManager.GetString("Processes", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Nivel de producto.
    '''</summary>
    Public Shared ReadOnly Property ProductLevel() As String
        Get
            Return ResourceManager.GetString("ProductLevel", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Versión del producto.
    '''</summary>
    Public Shared ReadOnly Property ProductVersion() As String
        Get
            Return ResourceManager.GetString("ProductVersion", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Perfil.
    '''</summary>
    Public Shared ReadOnly Property Profile() As String
        Get
            Return ResourceManager.GetString("Profile", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Progresivo.
    '''</summary>
    Public Shared ReadOnly Property Progressive() As String
        Get
            Return ResourceManager.GetString("Progressive", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Proyecto.
    '''</summary>
    Public Shared ReadOnly Property Project() As String
        Get
            Return ResourceManager.GetString("Project", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Proyecto:.
    '''</summary>
    Public Shared ReadOnly Property ProjectColon() As String
        Get
            Return ResourceManager.GetString("ProjectColon", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Archivos del proyecto.
    '''</summary>
    Public Shared ReadOnly Property ProjectFiles() As String
        Get
            Return ResourceManager.GetString("ProjectFiles", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Carpeta del proyecto.
    '''</summary>
    Public Shared ReadOnly Property ProjectFolder() As String
        Get
            Return ResourceManager.GetString("ProjectFolder", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Id proyecto.
    '''</summary>
    Public Shared ReadOnly Property ProjectId() As String
        Get
            Return ResourceManager.GetString("ProjectId", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Carpeta de configuración local del proyecto.
    '''</summary>
    Public Shared ReadOnly Property ProjectLocalConfigurationFolder() As String
        Get
            Return ResourceManager.GetString("ProjectLocalConfigurationFolder", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Página de proyecto.
    '''</summary>
    Public Shared ReadOnly Property ProjectPage() As String
        Get
            Return ResourceManager.GetString("ProjectPage", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Propiedades proyecto.
    '''</summary>
    Public Shared ReadOnly Property ProjectProperties() As String
        Get
            Return ResourceManager.GetString("ProjectProperties", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Proyectos.
    '''</summary>
    Public Shared ReadOnly Property Projects() As String
        Get
            Return ResourceManager.GetString("Projects", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Propagar selección a otros paneles.
    '''</summary>
    Public Shared ReadOnly Property PropagateSelectionToOtherPanels() As String
        Get
            Return ResourceManager.GetString("PropagateSelectionToOtherPanels", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Modo de propagación.
    '''</summary>
    Public Shared ReadOnly Property PropagationMode() As String
        Get
            Return ResourceManager.GetString("PropagationMode", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Modo de propagación de la selección a otros paneles del mismo cuadro.
    '''</summary>
    Public Shared ReadOnly Property PropagationModeToOtherPanelsOfThisSheet() As String
        Get
            Return ResourceManager.GetString("PropagationModeToOtherPanelsOfThisSheet", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Propagación a todos los paneles.
    '''</summary>
    Public Shared ReadOnly Property PropagationToAllPanels() As String
        Get
            Return ResourceManager.GetString("PropagationToAllPanels", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Propiedades.
    '''</summary>
    Public Shared ReadOnly Property Properties() As String
        Get
            Return ResourceManager.GetString("Properties", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Propiedades:.
    '''</summary>
    Public Shared ReadOnly Property PropertiesColon() As String
        Get
            Return ResourceManager.GetString("PropertiesColon", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a La propiedad &apos;Parámetro&apos; no ha sido asignada correctamente al parámetro &apos;Parámetro&apos;.
    '''</summary>
    Public Shared ReadOnly Property PropertyPArameterBetweenQuotesasNotBeenProperlyAssignedInParameter() As String
        Get
            Return ResourceManager.GetString("PropertyPArameterBetweenQuotesasNotBeenProperlyAssignedInParameter", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a La propiedad &apos;Parámetro&apos; está vinculada a un tipo incorrecto.
    '''</summary>
    Public Shared ReadOnly Property PropertyParameterBetweenQuotesLinkedToIncorrectType() As String
        Get
            Return ResourceManager.GetString("PropertyParameterBetweenQuotesLinkedToIncorrectType", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a La propiedad &apos;Parámetro&apos; no ha sido encontrada en ningún objeto de tipo &apos;Parámetro&apos;.
    '''</summary>
    Public Shared ReadOnly Property PropertyParameterBetweenQuotesNotFoundInObjectOfTypeParameterBetweenQuotes() As String
        Get
            Return ResourceManager.GetString("PropertyParameterBetweenQuotesNotFoundInObjectOfTypeParameterBetweenQuotes", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a La propiedad &apos;Parámetro&apos; no ha sido encontrada en el parámetro &apos;Parámetro&apos;.
    '''</summary>
    Public Shared ReadOnly Property PropertyParameterBetweenQuotesNotFoundInParameter() As String
        Get
            Return ResourceManager.GetString("PropertyParameterBetweenQuotesNotFoundInParameter", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Proteger documento con contraseña....
    '''</summary>
    Public Shared ReadOnly Property ProtectDocumentWithPassword() As String
        Get
            Return ResourceManager.GetString("ProtectDocumentWithPassword", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Proveedor.
    '''</summary>
    Public Shared ReadOnly Property Provider() As String
        Get
            Return ResourceManager.GetString("Provider", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Proxy:.
    '''</summary>
    Public Shared ReadOnly Property ProxyColon() As String
        Get
            Return ResourceManager.GetString("ProxyColon", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Fecha Publicación:.
    '''</summary>
    Public Shared ReadOnly Property PublicationDateColon() As String
        Get
            Return ResourceManager.GetString("PublicationDateColon", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Columna quarter:.
    '''</summary>
    Public Shared ReadOnly Property QuarterFieldColon() As String
        Get
            Return ResourceManager.GetString("QuarterFieldColon", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Consultas.
    '''</summary>
    Public Shared ReadOnly Property Queries() As String
        Get
            Return ResourceManager.GetString("Queries", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Consultas:.
    '''</summary>
    Public Shared ReadOnly Property QueriesColon() As String
        Get
            Return ResourceManager.GetString("QueriesColon", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Timeout de consultas (en segundos).
    '''</summary>
    Public Shared ReadOnly Property QueriesTimeoutParenthesesInSeconds() As String
        Get
            Return ResourceManager.GetString("QueriesTimeoutParenthesesInSeconds", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Consulta.
    '''</summary>
    Public Shared ReadOnly Property Query() As String
        Get
            Return ResourceManager.GetString("Query", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Consulta:.
    '''</summary>
    Public Shared ReadOnly Property QueryColon() As String
        Get
            Return ResourceManager.GetString("QueryColon", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Editor de consultas.
    '''</summary>
    Public Shared ReadOnly Property QueryEditor() As String
        Get
            Return ResourceManager.GetString("QueryEditor", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Consulta ejecutada correctamente a las.
    '''</summary>
    Public Shared ReadOnly Property QueryExecutedSuccessfullyAt() As String
        Get
            Return ResourceManager.GetString("QueryExecutedSuccessfullyAt", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Historia de consultas.
    '''</summary>
    Public Shared ReadOnly Property QueryHistory() As String
        Get
            Return ResourceManager.GetString("QueryHistory", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Consulta de catálogo (debe incluir la palabra clave &quot;Parámetro&quot;):.
    '''</summary>
    Public Shared ReadOnly Property QueryOfCatalogParameterBetweenBrakets() As String
        Get
            Return ResourceManager.GetString("QueryOfCatalogParameterBetweenBrakets", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Propiedades consulta.
    '''</summary>
    Public Shared ReadOnly Property QueryProperties() As String
        Get
            Return ResourceManager.GetString("QueryProperties", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a CONSULTA.
    '''</summary>
    Public Shared ReadOnly Property QueyUpperCase() As String
        Get
            Return ResourceManager.GetString("QueyUpperCase", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Se esperaba una entrada &quot;clave-descripción&quot; en la sección Parámetro: Parámetro.
    '''</summary>
    Public Shared ReadOnly Property QuotesDashKeyColonDescriptionWasExpectedInTheSectionParameterColonParameter() As String
        Get
            Return ResourceManager.GetString("QuotesDashKeyColonDescriptionWasExpectedInTheSectionParameterColonParameter", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Memoria RAM (Parámetro Mb):.
    '''</summary>
    Public Shared ReadOnly Property RamMemoryColonParameterMb() As String
        Get
            Return ResourceManager.GetString("RamMemoryColonParameterMb", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Rango abc.
    '''</summary>
    Public Shared ReadOnly Property RankingAbc() As String
        Get
            Return ResourceManager.GetString("RankingAbc", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Rango porcentual.
    '''</summary>
    Public Shared ReadOnly Property RankingPercentage() As String
        Get
            Return ResourceManager.GetString("RankingPercentage", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Lectura.
    '''</summary>
    Public Shared ReadOnly Property Read() As String
        Get
            Return ResourceManager.GetString("Read", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Lectura/Escritura.
    '''</summary>
    Public Shared ReadOnly Property ReadAndWrite() As String
        Get
            Return ResourceManager.GetString("ReadAndWrite", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Leidos Parámetro commits de Parámetro.
    '''</summary>
    Public Shared ReadOnly Property ReadedParameterCommitsOfParameter() As String
        Get
            Return ResourceManager.GetString("ReadedParameterCommitsOfParameter", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Leyendo Parámetro....
    '''</summary>
    Public Shared ReadOnly Property ReadingParameter() As String
        Get
            Return ResourceManager.GetString("ReadingParameter", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Leyendo archivos del proyecto....
    '''</summary>
    Public Shared ReadOnly Property ReadingProjectFilesElipsis() As String
        Get
            Return ResourceManager.GetString("ReadingProjectFilesElipsis", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Leidos metadatos de: Parámetro.
    '''</summary>
    Public Shared ReadOnly Property ReadMetadataColonParameter() As String
        Get
            Return ResourceManager.GetString("ReadMetadataColonParameter", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Sólo lectura.
    '''</summary>
    Public Shared ReadOnly Property ReadOnlyDocument() As String
        Get
            Return ResourceManager.GetString("ReadOnlyDocument", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Modo solo lectura.
    '''</summary>
    Public Shared ReadOnly Property ReadOnlyMode() As String
        Get
            Return ResourceManager.GetString("ReadOnlyMode", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Leidos Parámetro blobs de Parámetro.
    '''</summary>
    Public Shared ReadOnly Property ReadParameterBlobsOfParameter() As String
        Get
            Return ResourceManager.GetString("ReadParameterBlobsOfParameter", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Leidos Parámetro items de Parámetro.
    '''</summary>
    Public Shared ReadOnly Property ReadParameterItemsOfParameter() As String
        Get
            Return ResourceManager.GetString("ReadParameterItemsOfParameter", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Leyendo datos...
    '''</summary>
    Public Shared ReadOnly Property ReadRemoteTable() As String
        Get
            Return ResourceManager.GetString("ReadRemoteTable", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Listos para extraer y cargar datos del archivo Parámetro.
    '''</summary>
    Public Shared ReadOnly Property ReadyToExtractAndLoadFileDataParameter() As String
        Get
            Return ResourceManager.GetString("ReadyToExtractAndLoadFileDataParameter", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Listos para extraer y cargar datos de la tabla: Parámetro.
    '''</summary>
    Public Shared ReadOnly Property ReadyToExtractAndLoadTableDataParameter() As String
        Get
            Return ResourceManager.GetString("ReadyToExtractAndLoadTableDataParameter", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Recalcular.
    '''</summary>
    Public Shared ReadOnly Property Recalculate() As String
        Get
            Return ResourceManager.GetString("Recalculate", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Recalcular formato por defecto.
    '''</summary>
    Public Shared ReadOnly Property RecalculateDefaultFormat() As String
        Get
            Return ResourceManager.GetString("RecalculateDefaultFormat", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Catálogos recientes.
    '''</summary>
    Public Shared ReadOnly Property RecentCatalogs() As String
        Get
            Return ResourceManager.GetString("RecentCatalogs", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Catálogos recientes:.
    '''</summary>
    Public Shared ReadOnly Property RecentCatalogsColon() As String
        Get
            Return ResourceManager.GetString("RecentCatalogsColon", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Proyectos recientes.
    '''</summary>
    Public Shared ReadOnly Property RecentProjects() As String
        Get
            Return ResourceManager.GetString("RecentProjects", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Informes recientes.
    '''</summary>
    Public Shared ReadOnly Property RecentReports() As String
        Get
            Return ResourceManager.GetString("RecentReports", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Recientes.
    '''</summary>
    Public Shared ReadOnly Property Recents() As String
        Get
            Return ResourceManager.GetString("Recents", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Destinatarios:.
    '''</summary>
    Public Shared ReadOnly Property RecipientsColon() As String
        Get
            Return ResourceManager.GetString("RecipientsColon", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Registrar la actividad del SydadexServer en una base de datos de logs.
    '''</summary>
    Public Shared ReadOnly Property RecordSydadexServerActivityInALogDatabase() As String
        Get
            Return ResourceManager.GetString("RecordSydadexServerActivityInALogDatabase", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Reloj rojo.
    '''</summary>
    Public Shared ReadOnly Property RedClock() As String
        Get
            Return ResourceManager.GetString("RedClock", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Referencia a propiedad inexistente:.
    '''</summary>
    Public Shared ReadOnly Property ReferenceToNonExistentPropertyColon() As String
        Get
            Return ResourceManager.GetString("ReferenceToNonExistentPropertyColon", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Región:.
    '''</summary>
    Public Shared ReadOnly Property RegionColon() As String
        Get
            Return ResourceManager.GetString("RegionColon", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Servers registrados.
    '''</summary>
    Public Shared ReadOnly Property RegisteredServers() As String
        Get
            Return ResourceManager.GetString("RegisteredServers", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Servers registrados:.
    '''</summary>
    Public Shared ReadOnly Property RegisteredServersColon() As String
        Get
            Return ResourceManager.GetString("RegisteredServersColon", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Registrando servidor....
    '''</summary>
    Public Shared ReadOnly Property RegisterServerElipsis() As String
        Get
            Return ResourceManager.GetString("RegisterServerElipsis", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Valores de relación.
    '''</summary>
    Public Shared ReadOnly Property RelationValues() As String
        Get
            Return ResourceManager.GetString("RelationValues", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Versión instalada:.
    '''</summary>
    Public Shared ReadOnly Property ReleaseCompletedColon() As String
        Get
            Return ResourceManager.GetString("ReleaseCompletedColon", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Reload.
    '''</summary>
    Public Shared ReadOnly Property Reload() As String
        Get
            Return ResourceManager.GetString("Reload", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a &lt;b&gt;Recargar&lt;/b&gt; desde disco.
    '''</summary>
    Public Shared ReadOnly Property ReloadFromDisc() As String
        Get
            Return ResourceManager.GetString("ReloadFromDisc", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Reloading.
    '''</summary>
    Public Shared ReadOnly Property Reloading() As String
        Get
            Return ResourceManager.GetString("Reloading", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Recarga el servicio.
    '''</summary>
    Public Shared ReadOnly Property ReloadsTheService() As String
        Get
            Return ResourceManager.GetString("ReloadsTheService", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Recordar password.
    '''</summary>
    Public Shared ReadOnly Property RememberThisPassword() As String
        Get
            Return ResourceManager.GetString("RememberThisPassword", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Location remota.
    '''</summary>
    Public Shared ReadOnly Property RemoteLocation() As String
        Get
            Return ResourceManager.GetString("RemoteLocation", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Busca una cadena traducida similar a Url remota:.
    '''</summary>
    Public Shared ReadOnly Property RemoteUrl() As String
        Get
            Return ResourceManager.GetString("RemoteUrl", resourceCulture)
        End Get
    End Property
    
End Class
End Namespace
