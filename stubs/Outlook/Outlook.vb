' Stand-in for Outlook's object model (Microsoft.Office.Interop.Outlook): only the members the
' add-in calls. Mails and contacts come from a small XML file (see outlook.xml).
Imports System.Windows.Forms
Imports System.Xml.Serialization

Namespace Microsoft.Office.Interop.Outlook
    Public Enum OlDefaultFolders
        olFolderInbox = 6
        olFolderContacts = 10
    End Enum

    <XmlRoot("outlook")> Public Class Store
        <XmlElement("mail")> Public Mails() As MailItem = New MailItem() {}
        <XmlElement("contact")> Public Contacts() As ContactItem = New ContactItem() {}
    End Class

    Public Class MailItem
        Public SenderName As String = ""
        Public SenderEmailAddress As String = ""
        Public Subject As String = ""
        Public Body As String = ""
    End Class

    Public Class ContactItem
        ''' <summary>
        ''' Fields not given in the XML stay Nothing, whereas Outlook returns an empty string for a
        ''' text property that is not set.
        ''' </summary>
        Public FirstName, MiddleName, LastName, Suffix, JobTitle, Department, Subject As String
        Public Email1Address, Email2Address, Email3Address As String
        Public PrimaryTelephoneNumber, HomeTelephoneNumber, Home2TelephoneNumber As String
        Public MobileTelephoneNumber, OtherTelephoneNumber, BusinessFaxNumber As String
        Public BusinessAddressCountry, BusinessAddressCity, BusinessAddressState, BusinessAddressStreet, BusinessAddressPostalCode As String
        Public HomeAddressCountry, HomeAddressCity, HomeAddressState, HomeAddressStreet, HomeAddressPostalCode As String
        Public OtherAddressCountry, OtherAddressCity, OtherAddressState, OtherAddressStreet, OtherAddressPostalCode As String
        ' Outlook's "no date".
        Public Birthday As Date = #1/1/4501#
    End Class

    Public Class Application
        Private ReadOnly mStore As Store
        Private ReadOnly mExplorer As Explorer
        Private ReadOnly mExplorers As New Explorers
        Private ReadOnly mInspectors As New Inspectors

        Public Sub New(ByVal store As Store)
            mStore = store
            mExplorer = New Explorer(store.Mails)
        End Sub
        ''' <summary>
        ''' This always returns the one explorer made at construction, while in Outlook
        ''' ActiveExplorer can be Nothing when no explorer window is open.
        ''' </summary>
        Public Function ActiveExplorer() As Explorer
            Return mExplorer
        End Function
        Public ReadOnly Property Explorers() As Explorers
            Get
                Return mExplorers
            End Get
        End Property
        Public ReadOnly Property Inspectors() As Inspectors
            Get
                Return mInspectors
            End Get
        End Property
        ''' <summary>
        ''' Type is ignored here, while Outlook accepts only "MAPI".
        ''' </summary>
        Public Function GetNamespace(ByVal Type As String) As [NameSpace]
            Return New [NameSpace](mStore)
        End Function
    End Class

    ''' <summary>
    ''' Explorers and Inspectors are empty in this stub, while Outlook's are collections with Count,
    ''' Item and events for new windows.
    ''' </summary>
    Public Class Explorers
    End Class

    Public Class Inspectors
    End Class

    ' The explorer window: the "Menu Bar" and the inbox, whose selected rows are the Selection.
    Public Class Explorer
        Public ReadOnly Window As New Form
        Public ReadOnly MenuBar As New MenuStrip
        Public ReadOnly Inbox As New ListView
        Private ReadOnly mCommandBars As New Microsoft.Office.Core.CommandBars
        Public Event Activate()

        Public Sub New(ByVal mails() As MailItem)
            Window.Text = "Outlook - 收件箱"
            Window.Size = New System.Drawing.Size(640, 400)
            Inbox.Dock = DockStyle.Fill
            Inbox.View = View.Details
            Inbox.FullRowSelect = True
            Inbox.HideSelection = False
            Inbox.Columns.Add("发件人", 200)
            Inbox.Columns.Add("主题", 400)
            For Each m As MailItem In mails
                Inbox.Items.Add(New ListViewItem(New String() {m.SenderName & " <" & m.SenderEmailAddress & ">", m.Subject}) With {.Tag = m})
            Next
            Window.Controls.Add(Inbox)
            Window.Controls.Add(MenuBar)
            Window.MainMenuStrip = MenuBar
            mCommandBars.Add("Menu Bar", MenuBar)
            AddHandler Window.Activated, Sub(s, e) RaiseEvent Activate()
        End Sub
        Public ReadOnly Property CommandBars() As Microsoft.Office.Core.CommandBars
            Get
                Return mCommandBars
            End Get
        End Property
        Public ReadOnly Property Selection() As Selection
            Get
                Return New Selection(Inbox.SelectedItems)
            End Get
        End Property
    End Class

    Public Class Selection
        Private ReadOnly mItems As New List(Of Object)
        Friend Sub New(ByVal items As ListView.SelectedListViewItemCollection)
            For Each i As ListViewItem In items
                mItems.Add(i.Tag)
            Next
        End Sub
        Public ReadOnly Property Count() As Integer
            Get
                Return mItems.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal Index As Object) As Object
            Get
                Return mItems(CInt(Index) - 1)
            End Get
        End Property
    End Class

    Public Class [NameSpace]
        Private ReadOnly mStore As Store
        Friend Sub New(ByVal store As Store)
            mStore = store
        End Sub
        Public Function GetDefaultFolder(ByVal FolderType As OlDefaultFolders) As MAPIFolder
            ' Every folder type except contacts gives the inbox's mails here, unlike Outlook,
            ' which returns the folder asked for.
            If FolderType = OlDefaultFolders.olFolderContacts Then Return New MAPIFolder(mStore.Contacts)
            Return New MAPIFolder(mStore.Mails)
        End Function
    End Class

    Public Class MAPIFolder
        Private ReadOnly mItems As Items
        Friend Sub New(ByVal content As IList)
            mItems = New Items(content)
        End Sub
        Public ReadOnly Property Items() As Items
            Get
                Return mItems
            End Get
        End Property
    End Class

    Public Class Items
        Private ReadOnly mContent As IList
        Private mPos As Integer
        Friend Sub New(ByVal content As IList)
            mContent = content
        End Sub
        Public Function GetFirst() As Object
            mPos = 0
            Return GetNext()
        End Function
        Public Function GetNext() As Object
            If mPos >= mContent.Count Then Return Nothing
            mPos += 1
            Return mContent(mPos - 1)
        End Function
    End Class
End Namespace
