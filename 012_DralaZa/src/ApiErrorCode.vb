' Enumerates API errors for unexpected multiple rows and unknown routes.
Imports System.Runtime.CompilerServices
Imports ValmeZo
Imports Google.Apis.Translate.v2

Public Enum ApiErrorCode
    MultipleRowsNotExpected
    RouteNotFound
End Enum
