Imports System

''' <summary>
''' Plain holder for settings strings. No property checks or converts its value, and each value
''' stays Nothing until it is assigned.
''' </summary>
Public Class DBUpdateVar

    ''' <summary>
    ''' Twelve private backing fields, one per public property, and this class reads and writes them
    ''' only through those properties' getters and setters.
    ''' </summary>
    Private strMDBLocation As String
    Private strAppStatus As String
    Private strExportMDBPath As String
    Private strExportMSEPath As String
    Private strFinalVersion As String
    Private strINIname As String
    Private strSSVersion As String
    Private strDBVersion As String
    Private strServerName As String
    Private strPort As String
    Private strServerPath As String
    Private strDownloadMSEPath As String

    ''' <summary>
    ''' The getter returns the stored string unchanged and the setter overwrites it, so the last
    ''' assignment wins and an assigned Nothing or empty string is kept as is; every property below
    ''' follows the same pattern.
    ''' </summary>
    Public Property MDBLocation() As String
        Get
            Return Me.strMDBLocation
        End Get

        Set(ByVal value As String)
            Me.strMDBLocation = value
        End Set
    End Property

    ''' <summary>
    ''' APPLICATION_STATUS is backed by strAppStatus, so the property and field names differ.
    ''' </summary>
    Public Property APPLICATION_STATUS() As String

        Get
            Return Me.strAppStatus
        End Get

        Set(ByVal value As String)
            Me.strAppStatus = value
        End Set

    End Property

    Public Property ExportMDBPath() As String
        Get
            Return Me.strExportMDBPath
        End Get

        Set(ByVal value As String)
            Me.strExportMDBPath = value
        End Set

    End Property

    ''' <summary>
    ''' ExportMDBPath and ExportMSEPath each have their own field, so setting one leaves the other
    ''' untouched.
    ''' </summary>
    Public Property ExportMSEPath() As String
        Get
            Return Me.strExportMSEPath
        End Get

        Set(ByVal value As String)
            Me.strExportMSEPath = value
        End Set

    End Property

    ''' <summary>
    ''' FinalVersion, SSVersion and DBVersion are kept as text and never parsed here, so "1.10" and
    ''' "1.1" remain two distinct values.
    ''' </summary>
    Public Property FinalVersion() As String
        Get
            Return Me.strFinalVersion
        End Get

        Set(ByVal value As String)
            Me.strFinalVersion = value
        End Set
    End Property

    Public Property INIname() As String
        Get
            Return Me.strINIname
        End Get

        Set(ByVal value As String)
            Me.strINIname = value
        End Set
    End Property

    Public Property SSVersion() As String
        Get
            Return Me.strSSVersion
        End Get

        Set(ByVal value As String)
            Me.strSSVersion = value
        End Set
    End Property

    Public Property DBVersion() As String
        Get
            Return Me.strDBVersion
        End Get

        Set(ByVal value As String)
            Me.strDBVersion = value
        End Set
    End Property

    ''' <summary>
    ''' ServerName, PortName and ServerPath are stored independently, and this class never joins
    ''' them into one address.
    ''' </summary>
    Public Property ServerName() As String
        Get
            Return Me.strServerName
        End Get

        Set(ByVal value As String)
            Me.strServerName = value
        End Set
    End Property

    ''' <summary>
    ''' PortName reads and writes strPort. Search for both names when tracing where the port is
    ''' used.
    ''' </summary>
    Public Property PortName() As String
        Get
            ' The port is held as a String, so a value such as "8080" comes back as text and a
            ' reader must convert it before using it as a number.
            Return Me.strPort
        End Get

        Set(ByVal value As String)
            Me.strPort = value
        End Set
    End Property

    Public Property ServerPath() As String
        Get
            Return Me.strServerPath
        End Get

        Set(ByVal value As String)
            Me.strServerPath = value
        End Set
    End Property


    ''' <summary>
    ''' DownloadMSEPath has its own field apart from ExportMSEPath, so a value assigned to one is
    ''' never seen through the other.
    ''' </summary>
    Public Property DownloadMSEPath() As String
        Get
            Return Me.strDownloadMSEPath
        End Get

        Set(ByVal value As String)
            Me.strDownloadMSEPath = value
        End Set
    End Property

End Class
