' Extends the Windows Forms ListView to raise a Scroll event for horizontal and vertical scroll
' messages and a ColumnsResized event when the header reports a column change, and to block column
' resizing when AllowColumnResize is False. WndProc lets the base control handle each message
' first and only then inspects it, so the events fire after default processing and any result set
' here replaces the one the base produced.
Imports System.Windows.Forms

Public Class ResizeNotifyListView
    Inherits ListView

    Event ColumnsResized(ByVal sender As Object)
    Event Scroll(ByVal sender As Object, ByVal Direction As ScrollDirection)


    Public Enum ScrollDirection
        Horizontal
        Vertical
    End Enum

    Private Enum WindowMessages
        WM_HSCROLL = &H114
        WM_NOTIFY = &H4E
        WM_VSCROLL = &H115
    End Enum

    'System windows messages
    Private Enum HeaderNotifications
        HDN_FIRST = -300
        ''' <summary>
        ''' With HDN_FIRST at -300 this gives -326; each notification code is a negative offset from
        ''' that base.
        ''' </summary>
        HDN_BEGINTRACK = (HDN_FIRST - 26)
        HDN_ENDTRACK = (HDN_FIRST - 27)
        HDN_DIVIDERDBLCLICK = (HDN_FIRST - 25)
        HDN_ITEMCHANGING = (HDN_FIRST - 20)
    End Enum

    'Code creates a NMHDR structure from .h file
    Private Structure NMHDR
        Friend hWndFrom As IntPtr
        Friend idfrom As IntPtr
        Friend code As Integer
    End Structure

    ''' <summary>
    ''' Protected so derived controls can read the flag directly; it starts out allowing resize.
    ''' </summary>
    Protected mblnAllowColumnResize As Boolean = True


    Public Property AllowColumnResize() As Boolean
        Get
            Return mblnAllowColumnResize
        End Get
        Set(ByVal Value As Boolean)
            mblnAllowColumnResize = Value
        End Set
    End Property

    Public Sub New()
        MyBase.New()
    End Sub

    Protected Overridable Sub OnColumnHeaderResized()
        RaiseEvent ColumnsResized(Me)
    End Sub

    Protected Overridable Sub OnScroll(ByVal Direction As ScrollDirection)
        RaiseEvent Scroll(Me, Direction)
    End Sub

    Protected Overrides Sub WndProc(ByRef m As Message)


        ' An exception from the base handler is passed on to the caller, and no event is raised
        ' for that message.
        Try
            MyBase.WndProc(m)
        Catch e As Exception
            Throw
        End Try


        Select Case m.Msg
            Case WindowMessages.WM_HSCROLL
                OnScroll(ScrollDirection.Horizontal)
            Case WindowMessages.WM_VSCROLL
                OnScroll(ScrollDirection.Vertical)
            Case WindowMessages.WM_NOTIFY

                Dim hdr As NMHDR
                hdr = CType(m.GetLParam(GetType(NMHDR)), NMHDR)

                Select Case hdr.code
                    Case HeaderNotifications.HDN_BEGINTRACK
                        'probably not necessary, but non-sizeable columns might cause an exception
                        If mblnAllowColumnResize = False Then _
                            m.Result = (New System.IntPtr(1))
                    Case HeaderNotifications.HDN_ITEMCHANGING
                        ' The item-changing notification arrives before the header applies the
                        ' change, so ColumnsResized is raised while the old width is still in
                        ' place; a nonzero result instead cancels the change.
                        If mblnAllowColumnResize = True Then
                            OnColumnHeaderResized()
                        Else
                            m.Result = (New System.IntPtr(1))
                        End If
                End Select
        End Select
    End Sub

End Class
