' Pairs a file's full path with a culture name and lazily builds the matching CultureInfo on first
' access.
Imports System.Drawing.Imaging
Imports System
Imports System.Globalization
Imports System.Windows.Forms
Imports System.Security
Imports System.ComponentModel

Public Class ResourceFile
    Public FileFullName As String
    Public Culture As String


    Private _CultureInfo As CultureInfo

    Public ReadOnly Property CultureInfo() As CultureInfo
        Get
            ' The result is cached, so changing Culture after the first read has no effect; a
            ' Nothing Culture makes the constructor throw.
            If _CultureInfo Is Nothing Then _CultureInfo = New CultureInfo(Me.Culture)

            Return _CultureInfo
        End Get
    End Property

End Class
