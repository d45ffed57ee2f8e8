''' <summary>
''' Answer to a question, with Yes as 0 and so the default.
''' </summary>
<Serializable> Public Enum QuestionResult
    Yes = 0
    No = 1
    Cancel = 2
End Enum
