' Bases of the Docusaurus sidebar and navbar entries the documentation site writes as JSON.

''' <summary>
''' An entry of a Docusaurus sidebar (category, document or card).
''' </summary>
Public MustInherit Class DocusaurusSidebarItem
End Class

''' <summary>
''' An entry of the Docusaurus navbar (with or without its own sidebar).
''' </summary>
Public MustInherit Class DocusaurusNavbarItem
End Class
