Imports System.Globalization
Imports System.Threading

''' <summary>
''' Prints an AppData's customer name under a Korean and an English UI culture, then a BooleanResult.
''' </summary>
Module Program

    Sub Main()
        Dim data As New AppData With {.CustomerName_Ko = "홍길동", .CustomerName_En = "Hong Gildong"}

        Thread.CurrentThread.CurrentUICulture = New CultureInfo("ko-KR")
        Console.WriteLine(data.CustomerName)
        Thread.CurrentThread.CurrentUICulture = New CultureInfo("en-US")
        Console.WriteLine(data.CustomerName)

        Dim result As New BooleanResult(True, "saved", 3)
        Console.WriteLine(result.ToString())
    End Sub

End Module
