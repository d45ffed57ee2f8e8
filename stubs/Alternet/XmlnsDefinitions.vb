' Compile-only stand-in for the Alternet code editor, written from the callers (the programs' code and XAML); not the vendor's code.
' The XAML schema URIs the programs' XAML declares, mapped to the stand-in's namespace.
Imports System.Windows.Markup

<Assembly: XmlnsDefinition("http://schemas.alternetsoft.com/xaml/editor", "Alternet.Editor.Wpf")>
<Assembly: XmlnsDefinition("http://alternet-software.com/2011/xaml/editor", "Alternet.Editor.Wpf")>
