' Stand-in for Office's command bars (Microsoft.Office.Core): the toolbar, its controls and its
' button as Outlook's explorer holds them. Only the members that MimeTra calls; the parameter
' names match its named arguments, since most calls are late bound.
Namespace Microsoft.Office.Core

    Public Enum MsoBarPosition
        msoBarTop
    End Enum

    Public Enum MsoBarType
        msoBarTypeNormal
    End Enum

    Public Enum MsoControlType
        msoControlButton
    End Enum

    Public Enum MsoButtonStyle
        msoButtonIconAndCaption
    End Enum

    Public Class CommandBars
        Implements IEnumerable

        Private bars As New List(Of CommandBar)

        ''' <summary>
        ''' Position, MenuBar and Temporary are ignored; the bar is only named and appended.
        ''' </summary>
        Public Function Add(Optional ByVal Name As Object = Nothing, Optional ByVal Position As Object = Nothing, _
                            Optional ByVal MenuBar As Object = Nothing, Optional ByVal Temporary As Object = Nothing) As CommandBar
            Dim bar As New CommandBar()
            bar.Name = CStr(Name)
            bars.Add(bar)
            Return bar
        End Function

        ''' <summary>
        ''' Only names match here, and a missing name gives Nothing; Office also takes a number as
        ''' the index and raises an error for a name it lacks.
        ''' </summary>
        Public Function Item(ByVal Index As Object) As CommandBar
            Return bars.Find(Function(bar) bar.Name = CStr(Index))
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return bars.GetEnumerator()
        End Function
    End Class

    Public Class CommandBar
        Public Name As String
        Public Visible As Boolean
        Public Controls As New CommandBarControls()

        Public Function FindControl(Optional ByVal Tag As Object = Nothing) As CommandBarButton
            Return Controls.buttons.Find(Function(button) button.Tag = CStr(Tag))
        End Function
    End Class

    Public Class CommandBarControls
        Friend buttons As New List(Of CommandBarButton)

        Public Function Add(Optional ByVal Type As Object = Nothing, Optional ByVal Before As Object = Nothing, _
                            Optional ByVal Temporary As Object = Nothing) As CommandBarButton
            Dim button As New CommandBarButton()
            buttons.Insert(If(Before Is Nothing, buttons.Count, CInt(Before) - 1), button)
            Return button
        End Function
    End Class

    Public Class CommandBarButton
        Public Tag As String
        Public Caption As String
        Public TooltipText As String
        Public Style As MsoButtonStyle
        Public FaceId As Integer

        Public Event Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)

        ' what a user's click on the button does
        Public Sub Execute()
            RaiseEvent Click(Me, False)
        End Sub
    End Class

End Namespace
