Imports System.Runtime.InteropServices
Imports Xunit

''' <summary>
''' Finds a program's shown windows on the test run's display (DISPLAY) by title and clicks in them,
''' as a user does, through Xlib and its XTest extension.
''' </summary>
Friend Module X11
    ''' <summary>
    ''' Each declaration binds to the Xlib or XTest shared library by name. Every handle is passed
    ''' as IntPtr, which is 8 bytes on a 64-bit system, the width of an X display pointer and of a
    ''' window ID.
    ''' </summary>
    Private Declare Function XOpenDisplay Lib "libX11.so.6" (ByVal name As IntPtr) As IntPtr
    Private Declare Function XCloseDisplay Lib "libX11.so.6" (ByVal display As IntPtr) As Integer
    Private Declare Function XDefaultRootWindow Lib "libX11.so.6" (ByVal display As IntPtr) As IntPtr
    Private Declare Function XQueryTree Lib "libX11.so.6" (ByVal display As IntPtr, ByVal window As IntPtr, ByRef root As IntPtr, ByRef parent As IntPtr, ByRef children As IntPtr, ByRef count As Integer) As Integer
    Private Declare Function XFetchName Lib "libX11.so.6" (ByVal display As IntPtr, ByVal window As IntPtr, ByRef name As IntPtr) As Integer
    Private Declare Function XFree Lib "libX11.so.6" (ByVal data As IntPtr) As Integer
    ''' <summary>
    ''' The attributes come back as raw bytes, read at fixed offsets by Attributes and Viewable.
    ''' </summary>
    Private Declare Function XGetWindowAttributes Lib "libX11.so.6" (ByVal display As IntPtr, ByVal window As IntPtr, ByVal attributes As Byte()) As Integer
    Private Declare Function XTranslateCoordinates Lib "libX11.so.6" (ByVal display As IntPtr, ByVal source As IntPtr, ByVal target As IntPtr, ByVal x As Integer, ByVal y As Integer, ByRef targetX As Integer, ByRef targetY As Integer, ByRef child As IntPtr) As Integer
    Private Declare Function XFlush Lib "libX11.so.6" (ByVal display As IntPtr) As Integer
    Private Declare Function XRaiseWindow Lib "libX11.so.6" (ByVal display As IntPtr, ByVal window As IntPtr) As Integer
    ''' <summary>
    ''' Screen -1 means the screen the pointer is on, and a delay of zero sends the event at once.
    ''' </summary>
    Private Declare Function XTestFakeMotionEvent Lib "libXtst.so.6" (ByVal display As IntPtr, ByVal screen As Integer, ByVal x As Integer, ByVal y As Integer, ByVal delay As IntPtr) As Integer
    Private Declare Function XTestFakeButtonEvent Lib "libXtst.so.6" (ByVal display As IntPtr, ByVal button As Integer, ByVal press As Boolean, ByVal delay As IntPtr) As Integer

    ''' <summary>
    ''' True when a shown window has this title; its lowest shown control, if click, is clicked
    ''' in its middle (the CLOSE button of the extractor's form, the OK button of a message box).
    ''' </summary>
    Public Function Shown(ByVal title As String, Optional ByVal click As Boolean = False) As Boolean
        ' A null display name makes Xlib use the DISPLAY environment variable. Each call opens its
        ' own connection and closes it in the Finally block.
        Dim display As IntPtr = XOpenDisplay(IntPtr.Zero)
        Assert.NotEqual(IntPtr.Zero, display)
        Try
            ' The whole tree under the root is searched, depth first, so a window is found even
            ' when a window manager has put it inside a frame. The first viewable window whose
            ' title matches exactly is used.
            Dim window As IntPtr = Windows(display, XDefaultRootWindow(display)).FirstOrDefault(Function(w) Viewable(display, w) AndAlso Name(display, w) = title)
            If window = IntPtr.Zero Then Return False
            If click Then
                ' Among viewable windows with no children, it keeps the one whose top edge is
                ' lowest in the found window. On equal heights the first one found stays, since
                ' the comparison is strict.
                Dim lowest As IntPtr = IntPtr.Zero, lowestY As Integer = -1
                For Each w In Windows(display, window).Where(Function(c) Viewable(display, c) AndAlso Windows(display, c).Count = 0)
                    Dim x, y As Integer, child As IntPtr
                    ' Translates the control's origin into the found window's coordinates, so y is
                    ' its top edge there.
                    XTranslateCoordinates(display, w, window, 0, 0, x, y, child)
                    If y > lowestY Then lowest = w : lowestY = y
                Next
                Dim size = Attributes(display, lowest)
                Dim rootX, rootY As Integer, ignored As IntPtr
                ' Halves the width (offset 8) and the height (offset 12) to get the middle. For
                ' example a 75 by 23 control gives 37,11, which is then translated to root
                ' coordinates for XTest.
                XTranslateCoordinates(display, lowest, XDefaultRootWindow(display), BitConverter.ToInt32(size, 8) \ 2, BitConverter.ToInt32(size, 12) \ 2, rootX, rootY, ignored)
                ' on top of other programs' windows on the same display, so that the click reaches it
                XRaiseWindow(display, window)
                ' Moves the pointer there, then presses and releases button 1, the left button.
                ' XFlush sends the queued events before the connection is closed.
                XTestFakeMotionEvent(display, -1, rootX, rootY, IntPtr.Zero)
                XTestFakeButtonEvent(display, 1, True, IntPtr.Zero)
                XTestFakeButtonEvent(display, 1, False, IntPtr.Zero)
                XFlush(display)
            End If
            ' True whenever the window was found, whether or not it was clicked.
            Return True
        Finally
            XCloseDisplay(display)
        End Try
    End Function

    ''' <summary>All windows below this one, depth first.</summary>
    Private Function Windows(ByVal display As IntPtr, ByVal parent As IntPtr) As List(Of IntPtr)
        Dim list As New List(Of IntPtr)
        Dim root, up, children As IntPtr, count As Integer
        ' XQueryTree returns 0 when it fails, for example for a window already destroyed, and that
        ' window then adds nothing.
        If XQueryTree(display, parent, root, up, children, count) = 0 Then Return list
        For i As Integer = 0 To count - 1
            ' children points to an array of window IDs, each IntPtr.Size bytes wide.
            Dim child As IntPtr = Marshal.ReadIntPtr(children, i * IntPtr.Size)
            list.Add(child)
            list.AddRange(Windows(display, child))
        Next
        ' The array is allocated by Xlib and freed here after the recursion has read it.
        If children <> IntPtr.Zero Then XFree(children)
        Return list
    End Function

    Private Function Name(ByVal display As IntPtr, ByVal window As IntPtr) As String
        Dim text As IntPtr
        ' XFetchName fails or gives a null pointer for a window without a title. Nothing then
        ' never equals a title.
        If XFetchName(display, window, text) = 0 OrElse text = IntPtr.Zero Then Return Nothing
        ' The text is copied into a .NET string before XFree releases Xlib's buffer.
        Name = Marshal.PtrToStringAnsi(text)
        XFree(text)
    End Function

    ''' <summary>XWindowAttributes (64-bit layout): width at 8, height at 12, map_state at 92.</summary>
    Private Function Attributes(ByVal display As IntPtr, ByVal window As IntPtr) As Byte()
        ' 136 bytes, the size of XWindowAttributes in this layout.
        Dim data(135) As Byte
        XGetWindowAttributes(display, window, data)
        Return data
    End Function

    Private Function Viewable(ByVal display As IntPtr, ByVal window As IntPtr) As Boolean
        ' map_state 2 is IsViewable in Xlib: the window and all its ancestors are mapped.
        Return BitConverter.ToInt32(Attributes(display, window), 92) = 2
    End Function
End Module
