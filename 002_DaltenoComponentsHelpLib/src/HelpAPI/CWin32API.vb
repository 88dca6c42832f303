' Declares Windows entry points for showing help and checking network access: WinHelp in user32,
' HtmlHelp in hhctrl.ocx, and WinINet functions for connection state, opening a URL and querying
' an HTTP response. Two shared constants sit beside them for callers.
Option Strict On
Option Explicit On 

Namespace HelpAPI
Public Class CWin32API
    Public Declare Function WinHelp Lib "user32.dll" Alias "WinHelp" (ByVal hWndMain As Integer, ByVal lpszHelp As String, ByVal uCommand As Integer, ByVal dwData As Integer) As Integer
    Public Declare Function HtmlHelp Lib "hhctrl.ocx" Alias "HtmlHelp" (ByVal hWndMain As Integer, ByVal lpszHelp As String, ByVal uCommand As Integer, ByVal dwData As Integer) As Integer
    ''' <summary>
    ''' The second HtmlHelp overload passes an HH_FTS_QUERY structure by reference in place of the
    ''' integer dwData. It serves commands whose data argument points to a structure.
    ''' </summary>
    Public Declare Function HtmlHelp Lib "hhctrl.ocx" Alias "HtmlHelp" (ByVal hWndMain As Integer, ByVal lpszHelp As String, ByVal uCommand As Integer, ByRef dwData As HH_FTS_QUERY) As Integer

    Public Declare Function InternetGetConnectedState Lib "wininet.dll" Alias "InternetGetConnectedState" (ByRef nFlags As Integer, ByVal nReserved As Integer) As Boolean
    ''' <summary>
    ''' The handle that InternetOpen returns is the hInternet argument of InternetOpenUrl, and
    ''' handles from both are released with InternetCloseHandle.
    ''' </summary>
    Public Declare Function InternetOpen Lib "wininet.dll" Alias "InternetOpen" (ByVal strAgent As String, ByVal dwAccessType As Integer, ByVal strProxyName As String, ByVal strProxyBypass As String, ByVal dwFlag As Integer) As Integer
    Public Declare Function InternetOpenUrl Lib "wininet.dll" Alias "InternetOpenUrl" (ByVal hInternet As Integer, ByVal strURL As String, ByVal strHeader As String, ByVal dwHeaderLength As Integer, ByVal dwFlags As Integer, ByVal dwContext As Integer) As Integer
    Public Declare Function HttpQueryInfo Lib "wininet.dll" Alias "HttpQueryInfo" (ByVal hRequest As Integer, ByVal dwInfoLevel As Integer, ByRef lData As Integer, ByRef lLength As Integer, ByRef lIndex As Integer) As Boolean
    Public Declare Function InternetCloseHandle Lib "wininet.dll" Alias "InternetCloseHandle" (ByVal hHandle As Integer) As Boolean

    Public Const SW_SHOWNORMAL As Integer = 1
    Public Const INTERNET_CONNECTION_MODEM As Integer = 1

End Class

End Namespace
