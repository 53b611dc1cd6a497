' Stand-in for Telerik's WPF controls: maps their XAML namespace to the classes here.
Imports System.Windows.Markup

<Assembly: XmlnsDefinition("http://schemas.telerik.com/2008/xaml/presentation", "Telerik.Windows.Controls")>
