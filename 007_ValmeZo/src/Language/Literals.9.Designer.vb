Option Strict On
Option Explicit On

Imports System

Namespace Language

    Partial Public Class Literals

        '''<summary>
        '''  Looks up a localized string similar to Your computer windows version is higher than the recommended version to work optimally, we recommend installing version {0} of windows. You may continue using Sydadex Automate but errors could occur..
        '''</summary>
        Public Shared ReadOnly Property YouAreUsingAVersionHigherThanTheRecommendedVersion() As String
            Get
                Return ResourceManager.GetString("YouAreUsingAVersionHigherThanTheRecommendedVersion", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to You can change this setting from the solution properties..
        '''</summary>
        Public Shared ReadOnly Property YouCanChangeThisSettingFromTheProjectProperties() As String
            Get
                Return ResourceManager.GetString("YouCanChangeThisSettingFromTheProjectProperties", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to You can define multiple recipients by separating them with the symbol ;
        '''</summary>
        Public Shared ReadOnly Property YouCanDefineMultipleRecipientsBySeparatingThemWithParameter() As String
            Get
                Return ResourceManager.GetString("YouCanDefineMultipleRecipientsBySeparatingThemWithParameter", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to You do not have access to any document servers..
        '''</summary>
        Public Shared ReadOnly Property YouDoNotHaveAccessToAnyDocumentServers() As String
            Get
                Return ResourceManager.GetString("YouDoNotHaveAccessToAnyDocumentServers", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to You do not have permissions to use the catalog ( {0} ), contact your system administrator. .
        '''</summary>
        Public Shared ReadOnly Property YouDoNotHavePermissionsToUseTheCatalog() As String
            Get
                Return ResourceManager.GetString("YouDoNotHavePermissionsToUseTheCatalog", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to You have access to {0} private {0:repositório|repositórios}.
        '''</summary>
        Public Shared ReadOnly Property YouHaveAccessToParameterPrivateRepositories() As String
            Get
                Return ResourceManager.GetString("YouHaveAccessToParameterPrivateRepositories", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to You don&apos;t have no server registed that supports publishing, would you like to add one now?.
        '''</summary>
        Public Shared ReadOnly Property YouHaveNoRegisteredServerThatSupportsPublishingAskWantToAddOneNow() As String
            Get
                Return ResourceManager.GetString("YouHaveNoRegisteredServerThatSupportsPublishingAskWantToAddOneNow", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to You may now close this window..
        '''</summary>
        Public Shared ReadOnly Property YouMayNowCloseThisWindow() As String
            Get
                Return ResourceManager.GetString("YouMayNowCloseThisWindow", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to You must choose the name of the report.
        '''</summary>
        Public Shared ReadOnly Property YouMustChooseTheNameOfTheReport() As String
            Get
                Return ResourceManager.GetString("YouMustChooseTheNameOfTheReport", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to You must close the file before encrypting or decrypting it..
        '''</summary>
        Public Shared ReadOnly Property YouMustCloseTheFileBeforeEncryptingOrDecriptingIt() As String
            Get
                Return ResourceManager.GetString("YouMustCloseTheFileBeforeEncryptingOrDecriptingIt", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to You must define the variables to utilize them..
        '''</summary>
        Public Shared ReadOnly Property YouMustDefinieVariableToUseThem() As String
            Get
                Return ResourceManager.GetString("YouMustDefinieVariableToUseThem", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to You must select a branch.
        '''</summary>
        Public Shared ReadOnly Property YouMustSelectABranch() As String
            Get
                Return ResourceManager.GetString("YouMustSelectABranch", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to You must select a business item..
        '''</summary>
        Public Shared ReadOnly Property YouMustSelectaBusinessItem() As String
            Get
                Return ResourceManager.GetString("YouMustSelectaBusinessItem", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to You must select a catalog dimension.
        '''</summary>
        Public Shared ReadOnly Property YouMustSelectACatalogDimension() As String
            Get
                Return ResourceManager.GetString("YouMustSelectACatalogDimension", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to You must select a folder..
        '''</summary>
        Public Shared ReadOnly Property YouMustSelectAFolder() As String
            Get
                Return ResourceManager.GetString("YouMustSelectAFolder", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to You must select an authorization type.
        '''</summary>
        Public Shared ReadOnly Property YouMustSelectAnAuthorizationType() As String
            Get
                Return ResourceManager.GetString("YouMustSelectAnAuthorizationType", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to You must select an imported field.
        '''</summary>
        Public Shared ReadOnly Property YouMustSelectAnImportedField() As String
            Get
                Return ResourceManager.GetString("YouMustSelectAnImportedField", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to You must select an item.
        '''</summary>
        Public Shared ReadOnly Property YouMustSelectAnItem() As String
            Get
                Return ResourceManager.GetString("YouMustSelectAnItem", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to You must select at least one field from the two tables in order to generate the join..
        '''</summary>
        Public Shared ReadOnly Property YouMustSelectAtLeastOneFieldFromTheTwoTablesInOrderToGenerateTheJoin() As String
            Get
                Return ResourceManager.GetString("YouMustSelectAtLeastOneFieldFromTheTwoTablesInOrderToGenerateTheJoin", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to You must select a user.
        '''</summary>
        Public Shared ReadOnly Property YouMustSelectAUser() As String
            Get
                Return ResourceManager.GetString("YouMustSelectAUser", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to You must select columns to check.
        '''</summary>
        Public Shared ReadOnly Property YouMustSelectColumnsToCheck() As String
            Get
                Return ResourceManager.GetString("YouMustSelectColumnsToCheck", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to You must select the map field by which it links to the dimension.
        '''</summary>
        Public Shared ReadOnly Property YouMustSelectTheMapFieldByWhichItLinksToTheDimension() As String
            Get
                Return ResourceManager.GetString("YouMustSelectTheMapFieldByWhichItLinksToTheDimension", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to You must sign in to access the catalog ( {0} ), would you like to sign in now?.
        '''</summary>
        Public Shared ReadOnly Property YouMustSignInToAccessTheCatalog() As String
            Get
                Return ResourceManager.GetString("YouMustSignInToAccessTheCatalog", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to You must specify a correct key for parameter.
        '''</summary>
        Public Shared ReadOnly Property YouMustSpecifyACorrectKeyForParameter() As String
            Get
                Return ResourceManager.GetString("YouMustSpecifyACorrectKeyForParameter", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to You must specify a name for this column.
        '''</summary>
        Public Shared ReadOnly Property YouMustSpecifyANameForThisColumn() As String
            Get
                Return ResourceManager.GetString("YouMustSpecifyANameForThisColumn", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to You must specify a name for this folder. .
        '''</summary>
        Public Shared ReadOnly Property YouMustSpecifyANameForThisFolder() As String
            Get
                Return ResourceManager.GetString("YouMustSpecifyANameForThisFolder", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to You must specify a valid folder name,.
        '''</summary>
        Public Shared ReadOnly Property YouMustSpecifyAValidFolderName() As String
            Get
                Return ResourceManager.GetString("YouMustSpecifyAValidFolderName", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to You must specify a valid location..
        '''</summary>
        Public Shared ReadOnly Property YouMustSpecifyAValidLocation() As String
            Get
                Return ResourceManager.GetString("YouMustSpecifyAValidLocation", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to You must specify a valid name for this variable.
        '''</summary>
        Public Shared ReadOnly Property YouMustSpecifyAValidNameForThisVariable() As String
            Get
                Return ResourceManager.GetString("YouMustSpecifyAValidNameForThisVariable", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to You must specify a valid service location.
        '''</summary>
        Public Shared ReadOnly Property YouMustSpecifyAValidServiceLocation() As String
            Get
                Return ResourceManager.GetString("YouMustSpecifyAValidServiceLocation", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to You must specify connection name.
        '''</summary>
        Public Shared ReadOnly Property YouMustSpecifyConnectionName() As String
            Get
                Return ResourceManager.GetString("YouMustSpecifyConnectionName", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to You must specify file name.
        '''</summary>
        Public Shared ReadOnly Property YouMustSpecifyFileName() As String
            Get
                Return ResourceManager.GetString("YouMustSpecifyFileName", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to You must specify parameter name.
        '''</summary>
        Public Shared ReadOnly Property YouMustSpecifyParameterName() As String
            Get
                Return ResourceManager.GetString("YouMustSpecifyParameterName", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to You must specify the business element to use in the reports that use the parameter between quote entities.
        '''</summary>
        Public Shared ReadOnly Property YouMustSpecifyTheBusinessElementToUseInReportsThatUseParameterBetweenQuotes() As String
            Get
                Return ResourceManager.GetString("YouMustSpecifyTheBusinessElementToUseInReportsThatUseParameterBetweenQuotes", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to You must specify the parameter.
        '''</summary>
        Public Shared ReadOnly Property YouMustSpecifyTheParameter() As String
            Get
                Return ResourceManager.GetString("YouMustSpecifyTheParameter", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to You must specify the parameter column for the chart.
        '''</summary>
        Public Shared ReadOnly Property YouMustSpecifyTheParameterColumnForTheChart() As String
            Get
                Return ResourceManager.GetString("YouMustSpecifyTheParameterColumnForTheChart", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to You must specify user or group..
        '''</summary>
        Public Shared ReadOnly Property YouMustSpecifyUserOrGroup() As String
            Get
                Return ResourceManager.GetString("YouMustSpecifyUserOrGroup", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Your Name.
        '''</summary>
        Public Shared ReadOnly Property YourName() As String
            Get
                Return ResourceManager.GetString("YourName", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to You should not specify a parameters query if the request path does not contain any parameter.
        '''</summary>
        Public Shared ReadOnly Property YouShouldNotSpecifyAParametersQueryIfTheRequestPathDoesNotContainAnyParameter() As String
            Get
                Return ResourceManager.GetString("YouShouldNotSpecifyAParametersQueryIfTheRequestPathDoesNotContainAnyParameter", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
