' Wraps Win32 window, device-context and system-version calls with matching constants, plus small
' helpers built on them. The OS checks fill an OsVersionInfoEx through RtlGetVersion. GetWindowDpi
' relies on IsWindows8Point1OrGreater before it asks for a monitor's DPI, and falls back to 96
' otherwise. NativeRect is the by-reference lParam of the second SendMessage overload, so the
' edit-rectangle messages can read or write a rectangle. The class holds no shared state, and each
' helper can be called on its own in any order.
Imports System.Runtime.InteropServices

Namespace [Shared]
#Region "Pinvokes"
<Global.System.Security.SuppressUnmanagedCodeSecurity()>
Friend Class NativeMethods
    ''' <summary>
    ''' Index for the extended window style, read with GetWindowLongW and written with
    ''' SetWindowLongW. The WsExComposited flag below is a bit within that style.
    ''' </summary>
    Public Const GwlExStyle As Integer = -20
    Public Const EmGetRect As Integer = 178
    Public Const EmSetRect As Integer = 179
    Public Const EmSetRectNp As Integer = 180
    Public Const EcLeftMargin As Integer = 1
    Public Const EcRightMargin As Integer = 2
    ''' <summary>
    ''' Keeps only the low 16 bits. MakeLong uses it so a negative low word cannot spill its sign
    ''' bits into the high word.
    ''' </summary>
    Public Const LowWordMask As Integer = &HFFFF
    Public Const EmSetMargins As Integer = 211
    Public Const EmGetMargins As Integer = 212
    Public Const RdwErase As Integer = 4
    Public Const RdwFrame As Integer = &H400
    Public Const RdwInvalidate As Integer = 1
    Public Const RdwAllChildren As Integer = &H80
    Public Const RdwUpdateNow As Integer = &H100
    ''' <summary>
    ''' One call covers the frame, the client area and all child windows.
    ''' </summary>
    Public Const RedrawFlagsAll As Integer = RdwInvalidate Or RdwErase Or RdwAllChildren Or RdwUpdateNow Or RdwFrame
    Public Const WsExComposited As Integer = &H2000000
    Public Const WmSetRedraw As Integer = 11
    Public Const SwRestore As Integer = 9
    Private Const LogPixelsX As Integer = 88
    Private Const LogPixelsY As Integer = 90

    <DllImport("user32.dll", EntryPoint:="GetFocus", SetLastError:=True, CharSet:=CharSet.Auto)>
    Public Shared Function GetFocus() As IntPtr
    End Function
    <DllImport("user32.dll", SetLastError:=True, CharSet:=CharSet.Auto)>
    Public Shared Function GetForegroundWindow() As IntPtr
    End Function
    <DllImport("user32.dll", SetLastError:=True, CharSet:=CharSet.Auto)> _
    Public Shared Function IsChild(ByVal hWndParent As IntPtr, ByVal hwnd As IntPtr) As Boolean
    End Function
    <DllImport("user32", SetLastError:=True, CharSet:=CharSet.Auto, EntryPoint:="GetWindowLongW")> _
    Public Shared Function GetWindowLongW(ByVal hWnd As IntPtr, ByVal nIndex As Integer) As IntPtr
    End Function
    <DllImport("user32", SetLastError:=True, CharSet:=CharSet.Auto)> _
    Public Shared Function RedrawWindow(ByVal hwnd As IntPtr, ByVal lprcUpdate As IntPtr, ByVal hrgnUpdate As IntPtr, ByVal flags As Integer) As Boolean
    End Function
    <DllImport("user32.dll", SetLastError:=True, CharSet:=CharSet.Auto)>
    Public Shared Function SendMessage(ByVal hwnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
    End Function
    ''' <summary>
    ''' Second overload that marshals a NativeRect by reference, so a message can return a rectangle
    ''' or take one in lParam.
    ''' </summary>
    <DllImport("user32.dll", SetLastError:=True, CharSet:=CharSet.Auto)>
    Public Shared Function SendMessage(ByVal hwnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As IntPtr, ByRef lParam As NativeRect) As IntPtr
    End Function
    <DllImport("user32.dll", SetLastError:=True, CharSet:=CharSet.Auto)>
    Public Shared Function ShowWindow(ByVal hwnd As IntPtr, ByVal nCmdShow As Integer) As Boolean
    End Function
    <DllImport("user32", SetLastError:=True, CharSet:=CharSet.Auto)>
    Public Shared Function GetDesktopWindow() As IntPtr
    End Function
    <DllImport("user32", SetLastError:=True, CharSet:=CharSet.Auto)>
    Public Shared Function ReleaseCapture() As Boolean
    End Function
    <DllImport("user32.dll", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)>
    Public Shared Function SetFocus(ByVal hwnd As IntPtr) As IntPtr
    End Function
    <DllImport("user32", SetLastError:=True, CharSet:=CharSet.Auto)> _
    Public Shared Function SetProp(ByVal hwnd As IntPtr, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpString As String, ByVal hData As IntPtr) As Boolean
    End Function
    <DllImport("user32", SetLastError:=True, CharSet:=CharSet.Auto)> _
    Public Shared Function RemoveProp(ByVal hwnd As IntPtr, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpString As String) As IntPtr
    End Function
    <DllImport("user32", SetLastError:=True, CharSet:=CharSet.Auto, EntryPoint:="SetWindowLongW")> _
    Public Shared Function SetWindowLongW(ByVal hWnd As IntPtr, ByVal nIndex As Integer, ByVal dwNewLong As Integer) As IntPtr
    End Function
    <DllImport("user32.dll", SetLastError:=True, CharSet:=CharSet.Auto)> _
    Public Shared Function ClientToScreen(ByVal hWnd As IntPtr, ByRef p As Point) As Integer : End Function

    <DllImport("ntdll.dll", SetLastError:=True, CharSet:=CharSet.Auto, EntryPoint:="RtlGetVersion")>
    Public Shared Function RtlGetVersion(ByRef versionInfo As OsVersionInfoEx) As Int32
    End Function
    <DllImport("user32.dll", SetLastError:=True, CharSet:=CharSet.Auto)>
    Public Shared Function GetDC(hWnd As IntPtr) As IntPtr
    End Function
    <DllImport("user32.dll", SetLastError:=True, CharSet:=CharSet.Auto)>
    Public Shared Function ReleaseDC(hWnd As IntPtr, dc As IntPtr) As Integer
    End Function
    <DllImport("gdi32.dll", SetLastError:=True, CharSet:=CharSet.Auto)>
    Public Shared Function GetDeviceCaps(hDC As IntPtr, index As Integer) As Integer
    End Function
    <DllImport("user32.dll", SetLastError:=True, CharSet:=CharSet.Auto)>
    Public Shared Function MonitorFromWindow(hwnd As IntPtr, dwFlags As UInteger) As IntPtr
    End Function
    <DllImport("Shcore.dll", SetLastError:=True, CharSet:=CharSet.Auto)>
    Public Shared Function GetDpiForMonitor(hmonitor As IntPtr, dpiType As Integer, ByRef dpiX As UInteger, ByRef dpiY As UInteger) As Integer
    End Function

    Public Shared Function IsWindows10OrGreater() As Boolean
        Dim ver As New OsVersionInfoEx
        ' The size field must be set before the call to the marshaled size of this structure.
        ver.OsVersionInfoSize = Marshal.SizeOf(Of OsVersionInfoEx)(ver)
        Dim res As Int32 = RtlGetVersion(ver)
        ' Only a zero status counts as success. Any other result reports False, not an error.
        If res = 0 Then
            Return ver.MajorVersion >= 10
        End If
        Return False
    End Function
    Public Shared Function IsWindows8Point1OrGreater() As Boolean
        Dim ver As New OsVersionInfoEx
        ver.OsVersionInfoSize = Marshal.SizeOf(Of OsVersionInfoEx)(ver)
        Dim res As Int32 = RtlGetVersion(ver)
        If res = 0 Then
            ' Checks the major and minor numbers together, for example 6.3 and 10.0 pass but 6.2
            ' fails.
            Return ver.MajorVersion > 6 OrElse (ver.MajorVersion = 6 AndAlso ver.MinorVersion >= 3)
        End If
        Return False
    End Function
    ''' <summary>
    ''' Each failed step keeps the 96 default: a Nothing form, a form with no handle yet, an older
    ''' OS, a zero monitor handle or a nonzero result from GetDpiForMonitor. Checking
    ''' IsHandleCreated first keeps frm.Handle from forcing a handle to be created here.
    ''' </summary>
    Public Shared Function GetWindowDpi(ByVal frm As Form) As UInteger
        Dim dpi As UInteger = 96UI
        Dim monitor As IntPtr
        Dim dpiX As UInteger, dpiY As UInteger
        If frm IsNot Nothing Then
            If frm.IsHandleCreated Then
                If IsWindows8Point1OrGreater() Then
                    monitor = MonitorFromWindow(frm.Handle, 2UI)
                    If Not monitor.Equals(IntPtr.Zero) Then
                        If GetDpiForMonitor(monitor, 0, dpiX, dpiY) = 0 Then
                            ' Takes the larger axis when the two values differ, so callers get a
                            ' single value.
                            dpi = Math.Max(dpiX, dpiY)
                        End If
                    End If
                End If
            End If
        End If
        Return dpi
    End Function
    Public Shared Function MakeLong(ByVal LoWord As Integer, ByVal HIWORD As Integer) As Integer
        ' For example LoWord 5 and HIWORD 10 give (10 << 16) Or 5 = 655365. LoWord -1 becomes
        ' 65535 after masking. Any bits of HIWORD above the low 16 are shifted out.
        Return ((HIWORD << 16) Or (LoWord And LowWordMask))
    End Function
    ''' <summary>
    ''' Settings are looked up by the control's exact type name first. If none are registered for
    ''' it, the decision goes to its direct base type's name, so a control subclassed from a
    ''' registered type follows that type. Only one base level is tried. A Nothing control gives
    ''' False, but R is not checked.
    ''' </summary>
    Public Shared Function ShouldResizeControl(ByVal R As Brarevia.NetResize.NetResize, ctl As Control) As Boolean
        If ctl IsNot Nothing Then
            Dim ctlType As Type = ctl.GetType
            Dim TypeName As String = ctlType.FullName
            If R.FindControlSettings(TypeName) IsNot Nothing Then Return R.IsSizeResizable(TypeName)
            TypeName = ctlType.BaseType.FullName
            Return R.IsSizeResizable(TypeName)
        End If
        Return False
    End Function
    Public Shared Sub RedrawFrameAndChildren(ByVal hwnd As IntPtr)
        ' Zero rectangle and region pointers make the redraw cover the whole window. The Boolean
        ' result is ignored.
        RedrawWindow(hwnd, IntPtr.Zero, IntPtr.Zero, RedrawFlagsAll)
    End Sub
    ''' <summary>
    ''' An MDI child resolves to its parent, and a container resolves to itself. Any other form, or
    ''' Nothing, gives Nothing. Only the form's direct controls are scanned, and the first MdiClient
    ''' found is returned.
    ''' </summary>
    Public Shared Function GetMdiClient(ByVal MDIChildForm As Form) As MdiClient
        If MDIChildForm IsNot Nothing Then
            Dim F As Form = Nothing
            If MDIChildForm.IsMdiChild Then
                F = MDIChildForm.MdiParent
            ElseIf MDIChildForm.IsMdiContainer Then
                F = MDIChildForm
            End If
            If F IsNot Nothing Then
                For Each ctl As Control In F.Controls
                    If TypeOf ctl Is MdiClient Then Return DirectCast(ctl, MdiClient)
                Next
            End If
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Rounds up toward positive infinity. For 2.3, truncation gives 2 and the 0.3 remainder adds
    ''' 1, giving 3. For -2.3, truncation gives -2 and the remainder -0.3 is not positive, so -2 is
    ''' returned. A whole number is returned unchanged. CInt throws OverflowException outside the
    ''' Integer range.
    ''' </summary>
    Public Shared Function CeilToInt(ByVal d As Double) As Integer
        Dim a As Double = Math.Truncate(d)
        If d - a > 0 Then a += 1
        Return CInt(a)
    End Function

    ''' <summary>
    ''' Four integers stored in order as edges, not as width and height, matching the rectangle
    ''' layout the edit messages expect.
    ''' </summary>
    Public Structure NativeRect
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
        ''' <summary>
        ''' Converts a Rectangle's location and size into edges, for example X 10, Y 20, width 100,
        ''' height 50 become Right 110 and Bottom 70.
        ''' </summary>
        Public Sub New(ByVal R As Rectangle)
            Left = R.Left : Top = R.Top : Right = R.Right : Bottom = R.Bottom
        End Sub
        Public Sub New(ByVal R As NativeRect)
            Left = R.Left : Top = R.Top : Right = R.Right : Bottom = R.Bottom
        End Sub
        Public Function IsSameAs(ByVal R As NativeRect) As Boolean
            Return R.Left = Left AndAlso R.Top = Top AndAlso R.Right = Right AndAlso R.Bottom = Bottom
        End Function
        Public Overrides Function ToString() As String
            ' Prints left, top, width and height, not the right and bottom edges. The rectangle
            ' above prints as "10,20,100,50".
            Return Left.ToString() & "," & Top.ToString() & "," & (Right - Left).ToString() & "," & (Bottom - Top).ToString()
        End Function
        Public Function Width() As Integer
            Return Right - Left
        End Function
        Public Function Height() As Integer
            Return Bottom - Top
        End Function
    End Structure

    ''' <summary>
    ''' Sequential Unicode layout, so the structure marshals as integers followed by a fixed
    ''' 128-character inline string. Its marshaled size is what the version checks store in
    ''' OsVersionInfoSize.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)>
    Public Structure OsVersionInfoEx
        Public OsVersionInfoSize As Int32
        Public MajorVersion As Int32
        Public MinorVersion As Int32
        Public BuildNumber As Int32
        Public PlatformId As Int32
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=128)>
        Public CsdVersion As String
    End Structure
End Class
#End Region
End Namespace
