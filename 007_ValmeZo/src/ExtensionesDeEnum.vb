' Maps the combined ItemFullPosition values to their parts: the main side, the alignment along
' that side, and the vertical and horizontal components. For example, LeftBottom gives side Left,
' alignment End, vertical Bottom and horizontal Left. It also reads enum attributes, one of them
' cached per value.
Imports Sydadex.Sql

Public Module ExtensionesDeEnum

  <System.Runtime.CompilerServices.Extension()>
  Public Function GetEnumAttributeOnce(Of T As Attribute)(ByVal obj As [Enum]) As T
    ' The lookup is stored via GetOnce under this method's name, so reflection is not repeated for
    ' the same value.
    Return CType(obj.GetOnce(Function() obj.GetEnumAttribute(Of T), NameOf(GetEnumAttributeOnce)), T)
  End Function

  ' itemFullPosition Extensions:
  <System.Runtime.CompilerServices.Extension()>
  Public Function Position(ByVal align As ItemFullPosition) As ItemPosition
    ' The first word of the name picks the side. Case Else returns Right for Right, RightTop,
    ' RightBottom and any unlisted value.
    Select Case align
      Case ItemFullPosition.Top, ItemFullPosition.TopLeft, ItemFullPosition.TopRight
        Return ItemPosition.Top
      Case ItemFullPosition.Bottom, ItemFullPosition.BottomLeft, ItemFullPosition.BottomRight
        Return ItemPosition.Bottom
      Case ItemFullPosition.Left, ItemFullPosition.LeftTop, ItemFullPosition.LeftBottom
        Return ItemPosition.Left
      Case Else
        Return ItemPosition.Right
    End Select
  End Function
  <System.Runtime.CompilerServices.Extension()>
  Public Function IsVerticalPosition(ByVal position As ItemPosition) As Boolean
    Return position.IsIn(ItemPosition.Top, ItemPosition.Bottom)
  End Function
  <System.Runtime.CompilerServices.Extension()>
  Public Function Alignment(ByVal align As ItemFullPosition) As ItemPositionAlignment
    ' Start covers the left or top end of a side, End covers the right or bottom end, and plain
    ' sides fall to Center.
    Select Case align
      Case ItemFullPosition.TopLeft, ItemFullPosition.LeftTop, ItemFullPosition.BottomLeft, ItemFullPosition.RightTop
        Return ItemPositionAlignment.Start
      Case ItemFullPosition.TopRight, ItemFullPosition.LeftBottom, ItemFullPosition.BottomRight, ItemFullPosition.RightBottom
        Return ItemPositionAlignment.End
      Case Else
        Return ItemPositionAlignment.Center
    End Select
  End Function
  <System.Runtime.CompilerServices.Extension()>
  Public Function VerticalPosition(ByVal align As ItemFullPosition) As ItemPosition
    ' Left and Right alone have no vertical part, so they fall to Center.
    Select Case align
      Case ItemFullPosition.Top, ItemFullPosition.TopLeft, ItemFullPosition.TopRight, ItemFullPosition.LeftTop, ItemFullPosition.RightTop
        Return ItemPosition.Top
      Case ItemFullPosition.LeftBottom, ItemFullPosition.Bottom, ItemFullPosition.BottomLeft, ItemFullPosition.BottomRight, ItemFullPosition.RightBottom
        Return ItemPosition.Bottom
      Case Else
        Return ItemPosition.Center
    End Select
  End Function
  <System.Runtime.CompilerServices.Extension()>
  Public Function HorizontalPosition(ByVal align As ItemFullPosition) As ItemPosition
    ' Top and Bottom alone have no horizontal part, so they fall to Center.
    Select Case align
      Case ItemFullPosition.TopRight, ItemFullPosition.BottomRight, ItemFullPosition.Right, ItemFullPosition.RightTop, ItemFullPosition.RightBottom
        Return ItemPosition.Right
      Case ItemFullPosition.TopLeft, ItemFullPosition.Left, ItemFullPosition.LeftTop, ItemFullPosition.LeftBottom, ItemFullPosition.BottomLeft
        Return ItemPosition.Left
      Case Else
        Return ItemPosition.Center
    End Select
  End Function
  <System.Runtime.CompilerServices.Extension()>
  Public Function FileNameAttribute(ByVal obj As [Enum]) As String
    Dim att = obj.GetEnumAttribute(Of FileNameAttribute)()
    ' Returns Nothing when the attribute is absent, and an empty string when it is present without
    ' a name, so callers can tell these apart.
    If att Is Nothing Then Return Nothing
    Return att.Name.EmptyStringIfNull()
  End Function
End Module
