''' <summary>
''' Holds per-customer connection and display settings, all defaulting to empty strings except
''' SupportedVideoFormat ("*.mp4"). CustomerName picks the localized name from the current thread's
''' UI culture. GetUICultureBaseName walks Parent recursively until the parent is missing or has an
''' empty name, so "ko-KR" resolves to "ko" and yields CustomerName_Ko. Any other root culture, such
''' as "en" or "ja", falls to CustomerName_En.
''' </summary>
Public Class AppData
    Public Property CustomerID As String = ""
    Public Property CustomerName_Ko As String = ""
    Public Property CustomerName_En As String = ""
    Public Property APIAddress As String = ""
    Public Property FileUploadAPIAddress As String = ""
    Public Property Token As String = ""
    Public Property OnlineClassroomURL As String = ""
    Public Property ServiceURL As String = ""
    Public Property SupportedVideoFormat As String = "*.mp4"

    Public ReadOnly Property CustomerName As String
        Get
            Dim culturename As String = GetUICultureBaseName(System.Threading.Thread.CurrentThread.CurrentUICulture).ToLower
            If culturename = "ko" Then
                Return CustomerName_Ko
            Else
                Return CustomerName_En
            End If
        End Get
    End Property

    Public Shared Function GetUICultureBaseName(ByVal cul As System.Globalization.CultureInfo) As String
        If cul.Parent Is Nothing OrElse cul.Parent.Name = "" Then
            Return cul.Name
        Else
            Return GetUICultureBaseName(cul.Parent)
        End If
    End Function
End Class
