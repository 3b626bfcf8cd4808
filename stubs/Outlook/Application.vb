' A stand-in for the Outlook mail program. There is no COM here, so the program reaches it
' through CreateObject("Outlook.Application"), which finds this class by its ProgId. Only the
' members the error report uses are present, and nothing is really sent.
Namespace Outlook

    <System.Runtime.InteropServices.ComVisible(True)>
    <System.Runtime.InteropServices.ProgId("Outlook.Application")>
    Public Class Application
        Private ReadOnly m_explorers As New Explorers(Me)
        Friend m_activeExplorer As Explorer

        Public Sub New()
        End Sub

        Public ReadOnly Property Version As String
            Get
                Return GetType(Application).Assembly.GetName().Version.ToString()
            End Get
        End Property

        ''' <summary>Any item type gives a mail item (olMailItem = 0).</summary>
        Public Function CreateItem(ByVal itemType As Integer) As MailItem
            Return New MailItem()
        End Function

        ''' <summary>Nothing until an explorer has been activated.</summary>
        Public ReadOnly Property ActiveExplorer As Explorer
            Get
                Return m_activeExplorer
            End Get
        End Property

        Public ReadOnly Property Explorers As Explorers
            Get
                Return m_explorers
            End Get
        End Property

        Public Function GetNamespace(ByVal name As String) As MapiNamespace
            Return New MapiNamespace(name)
        End Function
    End Class

    Public Class Explorers
        Private ReadOnly m_application As Application
        Private ReadOnly m_items As New List(Of Explorer)

        Friend Sub New(ByVal application As Application)
            m_application = application
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_items.Count
            End Get
        End Property

        Public Function Add(ByVal folder As Object) As Explorer
            Dim oExplorer As New Explorer(m_application, folder)
            m_items.Add(oExplorer)
            Return oExplorer
        End Function

        ''' <summary>One-based, as in the mail program.</summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As Explorer
            Get
                Return m_items(index - 1)
            End Get
        End Property
    End Class

    Public Class Explorer
        Private ReadOnly m_application As Application

        Friend Sub New(ByVal application As Application, ByVal folder As Object)
            m_application = application
            CurrentFolder = folder
        End Sub

        Public Property CurrentFolder As Object

        Public Sub Activate()
            m_application.m_activeExplorer = Me
        End Sub
    End Class

    Public Class MapiNamespace
        Friend Sub New(ByVal name As String)
            Type = name
        End Sub

        Public ReadOnly Property Type As String

        Public Function GetDefaultFolder(ByVal folderType As Integer) As MAPIFolder
            Return New MAPIFolder(If(folderType = 6, "Inbox", "Folder " & folderType))
        End Function
    End Class

    Public Class MAPIFolder
        Friend Sub New(ByVal folderName As String)
            Name = folderName
        End Sub

        Public ReadOnly Property Name As String
    End Class

End Namespace
