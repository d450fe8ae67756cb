' Stand-in for Outlook, the host program: one running Outlook with one explorer and one mailbox.
' The mailbox is read from the plain text file that the environment variable OUTLOOK_MAILBOX names:
' one appointment a line, tab-separated: folder, start (yyyy-MM-dd HH:mm), subject, all-day
' (True/False), reminder minutes (empty: no reminder), recurring (True/False).
' "Calendar" is the default calendar, each folder named in the file is a calendar folder, and the
' mailbox also has an "Inbox" for mail.
Namespace Outlook

    Public Enum OlDefaultFolders
        olFolderCalendar
    End Enum

    Public Enum OlItemType
        olMailItem
        olAppointmentItem
    End Enum

    <System.Runtime.InteropServices.ProgId("Outlook.Application")> _
    Public Class Application
        ' every Application is the same running Outlook, with its one explorer
        Private Shared explorer As New Explorer()

        Public Function ActiveExplorer() As Explorer
            Return explorer
        End Function

        Public Function GetNamespace(ByVal Type As String) As [NameSpace]
            Return New [NameSpace]()
        End Function
    End Class

    Public Class Explorer
        Public CommandBars As New Microsoft.Office.Core.CommandBars()
    End Class

    Public Class [NameSpace]
        Public Function GetDefaultFolder(ByVal FolderType As OlDefaultFolders) As MAPIFolder
            Return New MAPIFolder("Calendar")
        End Function

        ' a small dialog that lists the mailbox's folders: OK gives the chosen one, Cancel Nothing
        Public Function PickFolder() As MAPIFolder
            Dim names As New List(Of String) From {"Inbox", "Calendar"}
            For Each fields In MAPIFolder.ReadMailbox()
                If Not names.Contains(fields(0)) Then names.Add(fields(0))
            Next
            Using dialog As New Windows.Forms.Form(), list As New Windows.Forms.ListBox(), _
                  btnOK As New Windows.Forms.Button(), btnCancel As New Windows.Forms.Button()
                dialog.Text = "Select Folder"
                list.Dock = Windows.Forms.DockStyle.Top
                list.Items.AddRange(names.ToArray())
                list.SelectedIndex = 0
                btnOK.Text = "OK"
                btnOK.DialogResult = Windows.Forms.DialogResult.OK
                btnOK.Top = list.Bottom + 8
                btnCancel.Text = "Cancel"
                btnCancel.DialogResult = Windows.Forms.DialogResult.Cancel
                btnCancel.Top = btnOK.Top
                btnCancel.Left = btnOK.Right + 8
                dialog.Controls.AddRange({list, btnOK, btnCancel})
                dialog.AcceptButton = btnOK
                dialog.CancelButton = btnCancel
                If dialog.ShowDialog() <> Windows.Forms.DialogResult.OK Then Return Nothing
                Return New MAPIFolder(CStr(list.SelectedItem))
            End Using
        End Function
    End Class

    Public Class MAPIFolder
        Private name As String

        Friend Sub New(ByVal folderName As String)
            name = folderName
        End Sub

        Friend Shared Function ReadMailbox() As IEnumerable(Of String())
            Return From line In IO.File.ReadAllLines(Environment.GetEnvironmentVariable("OUTLOOK_MAILBOX")) _
                   Where line.Trim() <> "" Select line.Split(ControlChars.Tab)
        End Function

        Public ReadOnly Property DefaultItemType() As OlItemType
            Get
                Return If(name = "Inbox", OlItemType.olMailItem, OlItemType.olAppointmentItem)
            End Get
        End Property

        Public ReadOnly Property Items() As Items
            Get
                Dim appointments As New Items()
                For Each fields In ReadMailbox()
                    If fields(0) = name Then
                        Dim item As New AppointmentItem()
                        item.Start = Date.Parse(fields(1), Globalization.CultureInfo.InvariantCulture)
                        item.Subject = fields(2)
                        item.AllDayEvent = CBool(fields(3))
                        item.ReminderSet = fields(4) <> ""
                        If item.ReminderSet Then item.ReminderMinutesBeforeStart = CInt(fields(4))
                        item.IsRecurring = CBool(fields(5))
                        appointments.list.Add(item)
                    End If
                Next
                Return appointments
            End Get
        End Property
    End Class

    Public Class Items
        Friend list As New List(Of AppointmentItem)
        Private position As Integer
        Public IncludeRecurrences As Boolean

        ' sorts by the items' start, the one property that the add-in sorts on
        Public Sub Sort(ByVal [Property] As String)
            list.Sort(Function(a, b) a.Start.CompareTo(b.Start))
        End Sub

        Public Function GetFirst() As AppointmentItem
            position = 0
            Return GetNext()
        End Function

        Public Function GetNext() As AppointmentItem
            If position >= list.Count Then Return Nothing
            position += 1
            Return list(position - 1)
        End Function
    End Class

    Public Class AppointmentItem
        Public Start As Date
        Public Subject As String
        Public AllDayEvent As Boolean
        Public ReminderSet As Boolean
        Public ReminderMinutesBeforeStart As Integer
        Public IsRecurring As Boolean
    End Class

End Namespace
