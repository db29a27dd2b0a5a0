Imports System.Globalization
Imports System.Threading
Imports Xunit

Public Class AppDataTests

    ''' <summary>
    ''' An empty name gives the invariant culture, which the third case expects to resolve to the
    ''' English name.
    ''' </summary>
    <Theory>
    <InlineData("ko-KR", "홍길동")>
    <InlineData("en-US", "Hong Gildong")>
    <InlineData("", "Hong Gildong")>
    Public Sub CustomerName_FollowsTheUICulture(ByVal cultureName As String, ByVal expected As String)
        Dim data As New AppData With {.CustomerName_Ko = "홍길동", .CustomerName_En = "Hong Gildong"}
        Dim saved As CultureInfo = Thread.CurrentThread.CurrentUICulture
        ' The Finally block restores the saved culture even when the assert fails, so later tests
        ' on this thread do not run under the changed culture.
        Try
            Thread.CurrentThread.CurrentUICulture = New CultureInfo(cultureName)
            Assert.Equal(expected, data.CustomerName)
        Finally
            Thread.CurrentThread.CurrentUICulture = saved
        End Try
    End Sub

    ''' <summary>
    ''' ko-KR is expected to give "ko", zh-Hant-TW to give "zh", and the invariant culture to give
    ''' an empty string.
    ''' </summary>
    <Theory>
    <InlineData("ko-KR", "ko")>
    <InlineData("zh-Hant-TW", "zh")>
    <InlineData("", "")>
    Public Sub GetUICultureBaseName_ClimbsToTheNeutralRoot(ByVal cultureName As String, ByVal expected As String)
        Assert.Equal(expected, AppData.GetUICultureBaseName(New CultureInfo(cultureName)))
    End Sub

    <Fact>
    Public Sub GetUICultureBaseName_ThrowsOnNothing()
        ' A Nothing argument is expected to raise NullReferenceException, not
        ' ArgumentNullException.
        Assert.Throws(Of NullReferenceException)(Function() AppData.GetUICultureBaseName(Nothing))
    End Sub

End Class
