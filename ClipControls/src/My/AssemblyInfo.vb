Imports System.Windows

' Lets WPF find the default styles in Themes/Generic.xaml (imgAction's template).
<Assembly: ThemeInfo(ResourceDictionaryLocation.None, ResourceDictionaryLocation.SourceAssembly)>
