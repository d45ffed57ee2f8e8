' Compile-only stand-in for the MindFusion diagram control, written from the callers (the programs' code and XAML); not the vendor's code.
' The XAML schema URI the programs' XAML declares, mapped to the stand-in's namespace.
Imports System.Windows.Markup

<Assembly: XmlnsDefinition("urn:schemas-alternet-com:mindfusion:2011:diagramming", "MindFusion.Diagramming.Wpf")>
