' A WebClient subclass that adds public fields for carrying per-request data alongside it.
Imports System.Net

Public Class clsWebClient
    Inherits WebClient

    Public tag As String
    Public filename As String
    Public TileLatLonBox As strLatLonBox
    Public AlphaValue As Integer
End Class
