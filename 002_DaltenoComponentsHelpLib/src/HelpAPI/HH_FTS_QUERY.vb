Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices

Namespace HelpAPI
    ''' <summary>
    ''' The HTML Help full-text-search query that HH_DISPLAY_SEARCH takes as its data.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)>
    Public Structure HH_FTS_QUERY
        ''' <summary>Size of the structure in bytes (Marshal.SizeOf).</summary>
        Public cbStruct As Integer
        Public fUniCodeStrings As Integer
        Public pszSearchQuery As String
        Public iProximity As Integer
        Public fStemmedSearch As Integer
        Public fTitleOnly As Integer
        Public fExecute As Integer
        Public pszWindow As String
    End Structure
End Namespace
