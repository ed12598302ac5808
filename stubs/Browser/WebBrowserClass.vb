' Stand-in for the browser's automation object (SHDocVw.WebBrowserClass): the pDisp / ppDisp of the events, Application, and the OLE object that GetOcx() returns.
Namespace SHDocVw

    Public Class WebBrowserClass
        Implements IOleObject

        Friend ReadOnly Host As AxSHDocVw.AxWebBrowser
        Private m_clientSite As IOleClientSite

        Friend Sub New(ByVal host As AxSHDocVw.AxWebBrowser)
            Me.Host = host
        End Sub

        Public ReadOnly Property Document() As Object
            Get
                Return Host.Document
            End Get
        End Property

        ' No script runs, so nothing asks the site for window.external.
        Public Sub SetClientSite(ByVal pClientSite As IOleClientSite) Implements IOleObject.SetClientSite
            m_clientSite = pClientSite
        End Sub

    End Class

End Namespace
