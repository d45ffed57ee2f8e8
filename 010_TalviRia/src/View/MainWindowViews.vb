' Names the two views the main window can switch between.
Namespace View

    Public Enum MainWindowViews
        Properties
        Bindings
    End Enum

End Namespace
