' Stand-in for the GrapeCity SpreadGrid for WPF assembly: maps the XAML namespace URIs the project's XAML uses
' to the stand-in's namespaces.
Imports System.Windows.Markup

<Assembly: XmlnsDefinition("http://schemas.grapecity.com/windows/spreadgrid/2012", "GrapeCity.Windows.SpreadGrid")>
<Assembly: XmlnsDefinition("http://schemas.grapecity.com/windows/spreadgrid/2012", "GrapeCity.Windows.SpreadGrid.Data")>
<Assembly: XmlnsDefinition("http://schemas.grapecity.com/windows/spreadgrid/2012", "GrapeCity.Windows.SpreadGrid.Editors")>
<Assembly: XmlnsDefinition("http://schemas.grapecity.com/windows/spreadgrid/2009/xaml/presentation", "GrapeCity.Windows.SpreadGrid")>
<Assembly: XmlnsDefinition("http://schemas.grapecity.com/windows/spreadgrid/2009/xaml/presentation", "GrapeCity.Windows.SpreadGrid.Data")>
<Assembly: XmlnsDefinition("http://schemas.grapecity.com/windows/spreadgrid/2009/xaml/presentation", "GrapeCity.Windows.SpreadGrid.Editors")>
<Assembly: XmlnsDefinition("http://schemas.grapecity.com/windows/spreadgrid/2009", "GrapeCity.Windows.SpreadGrid")>
<Assembly: XmlnsDefinition("http://schemas.grapecity.com/windows/spreadgrid/2016", "GrapeCity.Windows.SpreadGrid")>
