Imports System.Windows
Imports System.Windows.Controls

Partial Public Class ConfirmMessageBox
    Inherits Window

#Region "Constructor"
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Chains to the parameterless constructor so the XAML is loaded before Message and Title are
    ''' assigned.
    ''' </summary>
    Public Sub New(ByVal message As String, ByVal title As String)
        Me.New()
        Me.Message = message
        Me.Title = title
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' Dependency property so the XAML can bind the shown text; it defaults to an empty string.
    ''' </summary>
    Public Shared ReadOnly MessageProperty As DependencyProperty = DependencyProperty.Register("Message", GetType(String), GetType(ConfirmMessageBox), New FrameworkPropertyMetadata(""))
    Public Property Message() As String
        Get
            Return CStr(Me.GetValue(MessageProperty))
        End Get
        Set(ByVal value As String)
            Me.SetValue(MessageProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' The default caption comes from the OK resource string, read once when the property is
    ''' registered.
    ''' </summary>
    Public Shared ReadOnly OKButtonCaptionProperty As DependencyProperty = DependencyProperty.Register("OKButtonCaption", GetType(String), GetType(ConfirmMessageBox), New FrameworkPropertyMetadata(My.Resources.Resources.OK))
    Public Property OKButtonCaption() As String
        Get
            Return CStr(Me.GetValue(OKButtonCaptionProperty))
        End Get
        Set(ByVal value As String)
            Me.SetValue(OKButtonCaptionProperty, value)
        End Set
    End Property

#End Region

#Region "Events"

    ''' <summary>
    ''' Setting DialogResult to True makes ShowDialog return True for this button; closing the
    ''' window any other way makes it return False.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles btnClose.Click
        Me.DialogResult = True

        Me.Close()
    End Sub


#End Region


End Class
