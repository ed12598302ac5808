' Holds application settings read from Setting/MSSettingsDetail.xml beside the executable, as one
' shared instance. getMSSetting creates and loads that instance on first use. setMSSetting writes
' one field to the file through updateSetting and then reloads every property, so getMSSetting
' must have run before it. Values stay strings exactly as stored in the file.
Imports System.Xml
Imports System.Windows.Forms

Public Class MSSetting

    ''' <summary>
    ''' This is the single instance. It is created lazily by getMSSetting, and setMSSetting uses it
    ''' directly without creating it.
    ''' </summary>
    Private Shared myInstance As MSSetting
    Private m_exeVersion As String
    Private m_dataBaseVersion As String
    Private m_releaseVersion As String
    Private m_releaseDate As String
    Private m_bestViewed As String
    Private m_showDialog As String
    Private strAppFolder As String
    Private strFile As String

    Public Property exeVersion() As String
        Get
            Return Me.m_exeVersion
        End Get

        Set(ByVal value As String)
            Me.m_exeVersion = value
        End Set
    End Property

    Public Property dataBaseVersion() As String
        Get
            Return Me.m_dataBaseVersion
        End Get

        Set(ByVal value As String)
            Me.m_dataBaseVersion = value
        End Set
    End Property

    Public Property releaseVersion() As String
        Get
            Return Me.m_releaseVersion
        End Get

        Set(ByVal value As String)
            Me.m_releaseVersion = value
        End Set
    End Property

    Public Property releaseDate() As String
        Get
            Return Me.m_releaseDate
        End Get

        Set(ByVal value As String)
            Me.m_releaseDate = value
        End Set
    End Property

    Public Property bestViewed() As String
        Get
            Return Me.m_bestViewed
        End Get

        Set(ByVal value As String)
            Me.m_bestViewed = value
        End Set
    End Property

    Public Property showDialog() As String
        Get
            Return Me.m_showDialog
        End Get

        Set(ByVal value As String)
            Me.m_showDialog = value
        End Set
    End Property

    Private Sub New()
        ' The executable's folder is found by cutting its full path at the last directory
        ' separator.
        strAppFolder = Application.ExecutablePath.Substring(0, Application.ExecutablePath.LastIndexOf(System.IO.Path.DirectorySeparatorChar))
        strFile = strAppFolder & "/Setting/MSSettingsDetail.xml"
    End Sub

    Public Shared Function getMSSetting() As MSSetting

        If myInstance Is Nothing Then
            myInstance = New MSSetting
            myInstance.loadSettings()
        End If
        Return myInstance
    End Function

    Public Shared Sub setMSSetting(ByRef strFieldname As String, ByRef strValue As String)

        'upadate setting value
        myInstance.updateSetting(strFieldname, strValue)
        ' Reloading re-reads the saved file, so the properties show what was actually written. A
        ' field name with no matching element leaves the file and the properties as they were.
        myInstance.loadSettings()
    End Sub

    'To Load Setting from seeting XML flie
    Private Sub loadSettings()
        Dim doc As XmlDocument = New XmlDocument
        ' With no resolver, loading does not fetch external resources such as DTDs.
        doc.XmlResolver = Nothing
        doc.Load(strFile)

        Dim node As XmlNode
        Dim nodes As XmlNodeList

        ' Only a root element named NORDAZA_SETTINGS is read. A child whose name exactly matches
        ' one of the six upper-case names sets that property; the match is case-sensitive. Other
        ' children are ignored, and a property whose element is absent keeps its earlier value.
        nodes = doc.SelectNodes("NORDAZA_SETTINGS")
        For Each node In nodes
            Dim fields As XmlNodeList = node.ChildNodes

            For Each field As XmlNode In fields
                If field.Name.Equals("EXEVERSION") Then
                    ' This assigns through myInstance rather than Me; both are the same object
                    ' when reached from the shared methods.
                    myInstance.exeVersion = field.InnerText
                ElseIf field.Name.Equals("DATABASEVERSION") Then
                    myInstance.dataBaseVersion = field.InnerText
                ElseIf field.Name.Equals("RELEASEVERSION") Then
                    myInstance.releaseVersion = field.InnerText
                ElseIf field.Name.Equals("RELEASEDATE") Then
                    myInstance.releaseDate = field.InnerText
                ElseIf field.Name.Equals("BESTVIEWED") Then
                    myInstance.bestViewed = field.InnerText
                ElseIf field.Name.Equals("SHOWDIALOG") Then
                    myInstance.showDialog = field.InnerText
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Sets the text of the first child of NORDAZA_SETTINGS whose name equals strFieldname,
    ''' ignoring case, then saves and stops. If nothing matches, the file is never saved.
    ''' </summary>
    Public Sub updateSetting(ByRef strFieldname As String, ByRef strValue As String)
        Dim Doc As XmlDocument = New XmlDocument
        Doc.XmlResolver = Nothing
        Doc.Load(strFile)

        Dim Node As XmlNode
        Dim staticFieldNode As XmlNode
        Dim fieldnodes As XmlNodeList
        Dim nodes As XmlNodeList
        nodes = Doc.SelectNodes("NORDAZA_SETTINGS")
        For Each Node In nodes
            fieldnodes = Node.ChildNodes
            'Loop the XmlNode
            For Each staticFieldNode In fieldnodes
                If staticFieldNode.Name.ToUpper().Equals(strFieldname.ToUpper()) Then
                    staticFieldNode.InnerText = strValue
                    Doc.Save(strFile)
                    Return
                End If
            Next
        Next
    End Sub

End Class
