' Wraps one Endpoint for editing. Simple fields such as Path, Summary, Method and Cacheable write
' straight through to the Endpoint. The query, schema and statement fields are held as text and
' are only parsed back into the Endpoint when Validate runs. Each setter raises PropertyChanged,
' refreshes the tree node's text or icon where the node shows that field, and tells the owning
' ApiServiceEditor that the service was edited. The Show flags decide which optional fields are
' visible: setting a text field to Nothing hides it, while an empty string keeps it visible.
Imports ValmeZo
Imports Sydadex.Sql
Imports ValmeZo.Language
Imports System.Net.Http
Imports ValmeZo.Model

Namespace Sydadex.Etl.View

    Public Class EndPointViewModel
        Inherits ValmeZo.Model.NotifyPropertyChanged
        Private _Node As NodeEndpoint
        Public Property Node As NodeEndpoint
            Get
                Return _Node
            End Get
            Set(value As NodeEndpoint)
                ' Assigning a node pushes the current text and validation error into it at once,
                ' so a node attached after Validate still shows the last result. No
                ' PropertyChanged is raised for Node.
                If _Node Is value Then Return
                _Node = value
                value?.RefreshText()
                value?.SetError(ValidationResult)
            End Set
        End Property
        ''' <summary>
        ''' Path, Description, Summary and MethodName all feed the node's displayed text, which is
        ''' why RefreshText follows each write.
        ''' </summary>
        Public Property Path As String
            Get
                Return Endpoint.Path
            End Get
            Set(value As String)
                Endpoint.Path = value

                Node?.RefreshText()
                RaisePropertyChanged(NameOf(Path))
                RaiseApiServiceEdited()
            End Set
        End Property

        Public Property Description As String
            Get
                Return Endpoint.Description
            End Get
            Set(value As String)
                Endpoint.Description = value
                Node?.RefreshText()
                ' This reads back through the getter, so Nothing here means the Endpoint now holds
                ' Nothing. An empty string leaves ShowDescription unchanged. ShowDescription has
                ' no notification of its own, so it is raised explicitly below.
                If Description Is Nothing Then
                    ShowDescription = False
                End If
                RaisePropertyChanged(NameOf(Description))
                RaisePropertyChanged(NameOf(ShowDescription))
                RaiseApiServiceEdited()
            End Set
        End Property
        Public Property Summary As String
            Get
                Return Endpoint.Summary
            End Get
            Set(value As String)
                Endpoint.Summary = value
                Node?.RefreshText()
                RaisePropertyChanged(NameOf(Summary))
                RaiseApiServiceEdited()
            End Set
        End Property
        Public Property MethodName As String
            Get
                Return Endpoint.MethodName
            End Get
            Set(value As String)
                ' The stored name is the value filtered by OnlyBase62Chars, so reading MethodName
                ' right after setting it can return a different string than was given.
                Endpoint.MethodName = value.OnlyBase62Chars
                Node?.RefreshText()
                RaisePropertyChanged(NameOf(MethodName))
                RaiseApiServiceEdited()
            End Set
        End Property


        Public Property Method As HttpMethod
            Get
                Return Endpoint.Method
            End Get
            Set(value As HttpMethod)
                Endpoint.Method = value
                ' The HTTP method drives the node's icon rather than its text.
                Node?.RefreshIcon()
                RaisePropertyChanged(NameOf(Method))
                ' Choosing GET sets PayloadSchemaString to Nothing, which also clears
                ' Endpoint.PayloadSchema and hides the payload field. The check is by reference
                ' against the shared HttpMethod.Get instance.
                If value Is System.Net.Http.HttpMethod.Get Then
                    PayloadSchemaString = Nothing
                End If
                RaiseApiServiceEdited()
            End Set
        End Property

        Public Property AllowAnnonymousAccess As Boolean
            Get
                Return Endpoint.AllowAnnonymousAccess
            End Get
            Set(value As Boolean)
                Endpoint.AllowAnnonymousAccess = value

                RaisePropertyChanged(NameOf(AllowAnnonymousAccess))
                RaiseApiServiceEdited()
            End Set
        End Property

        Private _AuthorizationQueryString As String
        Public Property AuthorizationQueryString As String
            Get
                Return _AuthorizationQueryString
            End Get
            Set(value As String)
                ' In VB, string equality treats Nothing as an empty string, so this guard only
                ' skips a repeated non-Nothing value, and setting Nothing always runs the body.
                ' Example: when the current value is "" and "" is set, the setter returns early.
                ' When the current value is Nothing and Nothing is set, it still hides the field
                ' and raises events.
                If value IsNot Nothing AndAlso value = _AuthorizationQueryString Then Return
                _AuthorizationQueryString = value
                ' Non-empty text is not parsed here; it stays only in the backing field until
                ' Validate converts it. Empty text or Nothing clears Endpoint.AuthorizationQuery
                ' at once, but only Nothing also hides the field, so an emptied text box stays on
                ' screen.
                If value.IsNullOrEmpty Then
                    Endpoint.AuthorizationQuery = Nothing
                    If value Is Nothing Then
                        ShowAuthorizationQuery = False
                    End If
                Else
                    ShowAuthorizationQuery = True
                End If
                RaisePropertyChanged(NameOf(ShowAuthorizationQuery))
                RaisePropertyChanged(NameOf(AuthorizationQueryString))
                RaiseApiServiceEdited()
            End Set
        End Property

        Private _FoundQueryString As String
        ''' <summary>
        ''' Follows the same pattern as AuthorizationQueryString, applied to Endpoint.FoundQuery and
        ''' ShowFoundQuery.
        ''' </summary>
        Public Property FoundQueryString As String
            Get
                Return _FoundQueryString
            End Get
            Set(value As String)
                If value IsNot Nothing AndAlso value = _FoundQueryString Then Return
                _FoundQueryString = value
                If value.IsNullOrEmpty Then
                    Endpoint.FoundQuery = Nothing
                    If value Is Nothing Then
                        ShowFoundQuery = False
                    End If
                Else
                    ShowFoundQuery = True
                End If
                RaisePropertyChanged(NameOf(ShowFoundQuery))
                RaisePropertyChanged(NameOf(FoundQueryString))
                RaiseApiServiceEdited()
            End Set
        End Property

        Private _PayloadSchemaString As String
        ''' <summary>
        ''' Follows the same pattern as AuthorizationQueryString, applied to Endpoint.PayloadSchema
        ''' and ShowPayloadSchema.
        ''' </summary>
        Public Property PayloadSchemaString As String
            Get
                Return _PayloadSchemaString
            End Get
            Set(value As String)

                If value IsNot Nothing AndAlso value = _PayloadSchemaString Then Return
                _PayloadSchemaString = value
                If value.IsNullOrEmpty Then
                    Endpoint.PayloadSchema = Nothing
                    If value Is Nothing Then
                        ShowPayloadSchema = False
                    End If
                Else
                    ShowPayloadSchema = True
                End If
                RaisePropertyChanged(NameOf(PayloadSchemaString))
                RaisePropertyChanged(NameOf(ShowPayloadSchema))
                RaiseApiServiceEdited()
            End Set
        End Property

        Private _StatementsString As String
        ''' <summary>
        ''' Follows the same pattern as AuthorizationQueryString, applied to Endpoint.Statements and
        ''' ShowStatements.
        ''' </summary>
        Public Property StatementsString As String
            Get
                Return _StatementsString
            End Get
            Set(value As String)

                If value IsNot Nothing AndAlso value = _StatementsString Then Return
                _StatementsString = value
                If value.IsNullOrEmpty Then
                    Endpoint.Statements = Nothing
                    If value Is Nothing Then
                        ShowStatements = False
                    End If
                Else
                    ShowStatements = True
                End If
                RaisePropertyChanged(NameOf(StatementsString))
                RaisePropertyChanged(NameOf(ShowStatements))
                RaiseApiServiceEdited()
            End Set
        End Property

        Private _ResponseQueryString As String
        ''' <summary>
        ''' Unlike the other text fields, the response has no Show flag, so empty text only clears
        ''' Endpoint.Response.
        ''' </summary>
        Public Property ResponseQueryString As String
            Get
                Return _ResponseQueryString
            End Get
            Set(value As String)
                If value IsNot Nothing AndAlso value = _ResponseQueryString Then Return
                _ResponseQueryString = value
                If value.IsNullOrEmpty Then Endpoint.Response = Nothing
                RaisePropertyChanged(NameOf(ResponseQueryString))
                RaiseApiServiceEdited()
            End Set
        End Property

        Public Property Cacheable As Boolean
            Get
                Return Endpoint.Cacheable
            End Get
            Set(value As Boolean)
                Endpoint.Cacheable = value

                RaisePropertyChanged(NameOf(Cacheable))
                RaiseApiServiceEdited()
            End Set
        End Property

        ''' <summary>
        ''' These are plain auto-properties with no change notification. The setters above and
        ''' ShowField raise PropertyChanged for them by name.
        ''' </summary>
        Public Property ShowAuthorizationQuery As Boolean
        Public Property ShowPayloadSchema As Boolean
        Public Property ShowFoundQuery As Boolean
        Public Property ShowDescription As Boolean
        Public Property ShowStatements As Boolean

        ''' <summary>
        ''' Holds the first parse error from the last Validate call, or Nothing when every changed
        ''' text parsed.
        ''' </summary>
        Private _ValidationResult As ExecutionResult
        Public ReadOnly Property ValidationResult As ExecutionResult
            Get
                Return _ValidationResult
            End Get
        End Property


        Private _Endpoint As Endpoint
        Public ReadOnly Property Endpoint As Endpoint
            Get
                Return _Endpoint
            End Get
        End Property

        Private ReadOnly Editor As ApiServiceEditor
        ''' <summary>
        ''' Stays False while the constructor seeds the text fields, so RaiseApiServiceEdited does
        ''' not notify the editor about values that came from the Endpoint itself.
        ''' </summary>
        Private ReadOnly Initialized As Boolean
        Public Sub New(endpoint As Endpoint, editor As ApiServiceEditor)
            _Endpoint = endpoint
            Me.Editor = editor

            ' Each text field starts as the serialized form of its Endpoint value, or as Nothing
            ' when that value is Nothing. Through the setter, Nothing also sets the matching Show
            ' flag to False.
            ResponseQueryString = endpoint.Response?.SydadexSerialize
            PayloadSchemaString = endpoint.PayloadSchema?.SydadexSerialize
            FoundQueryString = endpoint.FoundQuery?.SydadexSerialize
            AuthorizationQueryString = endpoint.AuthorizationQuery?.SydadexSerialize
            StatementsString = endpoint.Statements?.SydadexSerialize
            ShowDescription = Not Description.IsNullOrEmpty
            Initialized = True
        End Sub

        Private Sub RaiseApiServiceEdited()
            If Initialized Then Editor.RaiseApiServiceEdited()
        End Sub

        ''' <summary>
        ''' Sets the four optional text fields to Nothing, which hides them and clears their
        ''' Endpoint values; ResponseQueryString is left alone. Each assignment sends its own edit
        ''' notice.
        ''' </summary>
        Public Sub EnsureNotStaticProperties()
            AuthorizationQueryString = Nothing
            FoundQueryString = Nothing
            PayloadSchemaString = Nothing
            StatementsString = Nothing
        End Sub
        ''' <summary>
        ''' Parses each text field back into the Endpoint, but only when the text differs from the
        ''' Endpoint's current serialized value, so unchanged text is not parsed again. The steps
        ''' run in a fixed order: response, authorization, payload, found, statements. Once one step
        ''' fails, every later step is skipped, so ValidationResult reports at most one error. A
        ''' failed parse leaves the Endpoint's previous value in place. Empty text is compared but
        ''' never parsed, since its setter has already cleared the Endpoint value.
        ''' </summary>
        Public Sub Validate()
            _ValidationResult = Nothing
            ' VB's <> treats Nothing and an empty string as equal, so Nothing text against a
            ' Nothing Endpoint value counts as unchanged.
            If ResponseQueryString <> Endpoint.Response?.SydadexSerialize Then
                Try
                    If Not ResponseQueryString.IsNullOrEmpty Then
                        Endpoint.Response = ApiServiceEditor.GetJsonStatementOrException(ResponseQueryString)
                    End If
                Catch ex As Exception
                    _ValidationResult = New ExecutionResult(String.Format(Literals.ErrorGettingParameter, Literals.Response.EntrecomillaDoble), ex)
                End Try
            End If
            If _ValidationResult Is Nothing AndAlso AuthorizationQueryString <> Endpoint.AuthorizationQuery?.SydadexSerialize Then
                Try
                    If Not AuthorizationQueryString.IsNullOrEmpty Then
                        Endpoint.AuthorizationQuery = AuthorizationQueryString.ToQueryStatement
                    End If
                Catch ex As Exception
                    _ValidationResult = New ExecutionResult(String.Format(Literals.ErrorGettingParameter, Literals.Verification401Unauthorized.EntrecomillaDoble), ex)
                End Try
            End If
            If _ValidationResult Is Nothing AndAlso PayloadSchemaString <> Endpoint.PayloadSchema?.SydadexSerialize Then
                Try
                    If Not PayloadSchemaString.IsNullOrEmpty Then
                        Endpoint.PayloadSchema = ApiServiceEditor.GetJsonStatementOrException(PayloadSchemaString)
                    End If

                Catch ex As Exception
                    _ValidationResult = New ExecutionResult(String.Format(Literals.ErrorGettingParameter, Literals.PayloadSchema.EntrecomillaDoble), ex)
                End Try
            End If
            If _ValidationResult Is Nothing AndAlso FoundQueryString <> Endpoint.FoundQuery?.SydadexSerialize Then
                Try
                    If Not FoundQueryString.IsNullOrEmpty Then
                        Endpoint.FoundQuery = FoundQueryString.ToQueryStatement
                    End If
                Catch ex As Exception
                    _ValidationResult = New ExecutionResult(String.Format(Literals.ErrorGettingParameter, Literals.Verification404NotFound.EntrecomillaDoble), ex)
                End Try
            End If
            If _ValidationResult Is Nothing AndAlso StatementsString <> Endpoint.Statements?.SydadexSerialize Then
                Try
                    If Not StatementsString.IsNullOrEmpty Then
                        Endpoint.Statements = StatementsString.ToStatements(Nothing)
                    End If
                Catch ex As Exception
                    _ValidationResult = New ExecutionResult(String.Format(Literals.ErrorGettingParameter, Literals.Verification404NotFound.EntrecomillaDoble), ex)
                End Try
            End If
            ' The result is raised and handed to the node even when it is Nothing, which clears an
            ' error shown there earlier.
            RaisePropertyChanged(NameOf(ValidationResult))
            Node?.SetError(ValidationResult)
        End Sub

#Region "Commands"
        Public ReadOnly Property ShowFieldCommand As New Comando(AddressOf ShowField)
        ''' <summary>
        ''' The command parameter must name a public writable Boolean property such as
        ''' ShowPayloadSchema. Otherwise GetProperty returns Nothing and the SetValue call fails.
        ''' </summary>
        Private Sub ShowField(propertyName As String)
            Dim pi = [GetType].GetProperty(propertyName)
            pi.SetValue(Me, True)
            RaisePropertyChanged(propertyName)
        End Sub
        ''' <summary>
        ''' Each Hide command sets its text to Nothing. The setter turns that into a hidden field, a
        ''' cleared Endpoint value and an edit notice.
        ''' </summary>
        Public ReadOnly Property HidePayloadCommand As New Comando(Sub()
                                                                       PayloadSchemaString = Nothing
                                                                   End Sub)

        Public ReadOnly Property HideFoundCommand As New Comando(Sub()
                                                                     FoundQueryString = Nothing
                                                                 End Sub)
        Public ReadOnly Property HideAuthorizationCommand As New Comando(Sub()
                                                                             AuthorizationQueryString = Nothing
                                                                         End Sub)
        Public ReadOnly Property HideStatementsCommand As New Comando(Sub()
                                                                          StatementsString = Nothing
                                                                      End Sub)
        ''' <summary>
        ''' Setting Description to Nothing clears it on the Endpoint, and the setter then hides the
        ''' description.
        ''' </summary>
        Public ReadOnly Property HideDescriptionCommand As New Comando(Sub()
                                                                           Description = Nothing
                                                                       End Sub)
#End Region
    End Class
End Namespace
