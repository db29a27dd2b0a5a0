Imports System.Windows

' Tells WPF that the default styles of this assembly's controls stand in Themes/Generic.xaml.
<Assembly: ThemeInfo(ResourceDictionaryLocation.None, ResourceDictionaryLocation.SourceAssembly)>
