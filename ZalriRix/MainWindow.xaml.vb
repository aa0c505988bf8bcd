' Builds a borderless helpdesk ticket window: the user fills in contact details, picks a priority,
' and can add a full-desktop screenshot and one file before submitting. When the window loads, it
' sets label text from resources, restores saved contact fields from the registry, fetches an auth
' token and shows an optional alert from the remote API. Focus, hover and click handlers swap
' background images and open or close a priority dropdown made of one image and three buttons. The
' screenshot and attachment handlers record file paths in shared fields, using the "emptyPath"
' sentinel for none. The submit handler reads those paths, encodes the files as base64 and posts a
' JSON ticket, with the token from load in the auth header.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Net.Http
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports Microsoft.Win32
Imports Newtonsoft.Json

Partial Public Class MainWindow

    ''' <summary>
    ''' These Win32 message constants are used only by MainWindow_MouseDown to make a left-button
    ''' press anywhere on the window act like a press on the title bar.
    ''' </summary>
    Private Const WM_NCLBUTTONDOWN As Integer = &HA1
    Private Const HT_CAPTION As Integer = &H2
    <DllImportAttribute("user32.dll", CharSet:=CharSet.Auto)>
    Private Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
    End Function
    ''' <summary>
    ''' ReleaseCapture is called before the caption message so the mouse capture WPF took on
    ''' button-down does not interfere with the system move loop.
    ''' </summary>
    <DllImportAttribute("user32.dll", CharSet:=CharSet.Auto)>
    Private Shared Function ReleaseCapture() As Boolean
    End Function

    ''' <summary>
    ''' Closes the priority dropdown when the window loses activation, so the menu is never left
    ''' open behind another window; the same collapse-and-reset block is repeated in several
    ''' handlers below.
    ''' </summary>
    Private Sub MainWindow_Deactivated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivated
        If imgPriorityMenu.Visibility = Windows.Visibility.Visible Then
            imgPriorityMenu.Visibility = Windows.Visibility.Collapsed
            btnMedium.Visibility = Windows.Visibility.Collapsed
            btnHigh.Visibility = Windows.Visibility.Collapsed
            btnCritical.Visibility = Windows.Visibility.Collapsed
            imgPriority.Source = New BitmapImage(New Uri("pack://application:,,,/Resources/HDBPriority.png", UriKind.Absolute)) 'Deactivated
        End If
    End Sub
    ''' <summary>
    ''' The hover images for the screenshot, attachment and submit buttons come from resource
    ''' strings that must hold absolute URIs, because UriKind.Absolute throws on a relative one.
    ''' </summary>
    Private Sub btnAttachment_MouseEnter(sender As Object, e As Input.MouseEventArgs)
        imgAttachment.Source = New BitmapImage(New Uri(My.Resources.AttachmentButtonHover, UriKind.Absolute))
    End Sub
    Private Sub btnAttachment_MouseLeave(sender As Object, e As Input.MouseEventArgs)
        imgAttachment.Source = New BitmapImage(New Uri(My.Resources.AttachmentButton, UriKind.Absolute))
    End Sub
    Private Sub btnSubmit_MouseEnter(sender As Object, e As Input.MouseEventArgs)
        imgSubmit.Source = New BitmapImage(New Uri(My.Resources.SubmitButtonHover, UriKind.Absolute))
    End Sub
    Private Sub btnSubmit_MouseLeave(sender As Object, e As Input.MouseEventArgs)
        imgSubmit.Source = New BitmapImage(New Uri(My.Resources.SubmitButton, UriKind.Absolute))
    End Sub
    Private Sub btnScreenshot_MouseEnter(sender As Object, e As Input.MouseEventArgs)
        imgScreenshot.Source = New BitmapImage(New Uri(My.Resources.ScreenshotButtonHover, UriKind.Absolute))
    End Sub

    Private Sub btnScreenshot_MouseLeave(sender As Object, e As Input.MouseEventArgs)
        imgScreenshot.Source = New BitmapImage(New Uri(My.Resources.ScreenshotButton, UriKind.Absolute))
    End Sub

    ''' <summary>
    ''' The exit button's hover images are hard-coded pack URIs into the application's own Resources
    ''' folder rather than resource strings.
    ''' </summary>
    Private Sub btnExit_MouseEnter(sender As Object, e As Input.MouseEventArgs)
        imgExit.Source = New BitmapImage(New Uri("pack://application:,,,/Resources/HDBXHover.png", UriKind.Absolute))
    End Sub
    Private Sub btnExit_MouseLeave(sender As Object, e As Input.MouseEventArgs)
        imgExit.Source = New BitmapImage(New Uri("pack://application:,,,/Resources/HDBX.png", UriKind.Absolute))
    End Sub

    ''' <summary>
    ''' Each text box's GotFocus swaps in an "Active" background image and closes the priority
    ''' dropdown, so focusing another field dismisses an open menu.
    ''' </summary>
    Private Sub txtName_GotFocus(sender As Object, e As RoutedEventArgs)
        Dim imgNameActive As New ImageBrush With {
            .ImageSource = New BitmapImage(New Uri("pack://application:,,,/Resources/HDBNameActive.png", UriKind.Absolute))
        }
        txtName.Background = imgNameActive
        imgPriorityMenu.Visibility = Windows.Visibility.Collapsed
        btnMedium.Visibility = Windows.Visibility.Collapsed
        btnHigh.Visibility = Windows.Visibility.Collapsed
        btnCritical.Visibility = Windows.Visibility.Collapsed
        imgPriority.Source = New BitmapImage(New Uri("pack://application:,,,/Resources/HDBPriority.png", UriKind.Absolute))
    End Sub
    ''' <summary>
    ''' Each LostFocus puts back the normal background image, undoing the matching GotFocus; the
    ''' brush is rebuilt on every call instead of cached.
    ''' </summary>
    Private Sub txtName_LostFocus(sender As Object, e As RoutedEventArgs)
        Dim imgName As New ImageBrush With {
            .ImageSource = New BitmapImage(New Uri("pack://application:,,,/Resources/HDBName.png", UriKind.Absolute))
        }
        txtName.Background = imgName
    End Sub

    Private Sub txtEmail_GotFocus(sender As Object, e As RoutedEventArgs)
        Dim imgEmailActive As New ImageBrush With {
            .ImageSource = New BitmapImage(New Uri("pack://application:,,,/Resources/HDBEmailActive.png", UriKind.Absolute))
        }
        txtEmail.Background = imgEmailActive
        imgPriorityMenu.Visibility = Windows.Visibility.Collapsed
        btnMedium.Visibility = Windows.Visibility.Collapsed
        btnHigh.Visibility = Windows.Visibility.Collapsed
        btnCritical.Visibility = Windows.Visibility.Collapsed
        imgPriority.Source = New BitmapImage(New Uri("pack://application:,,,/Resources/HDBPriority.png", UriKind.Absolute))
    End Sub
    Private Sub txtEmail_LostFocus(sender As Object, e As RoutedEventArgs)
        Dim imgEmail As New ImageBrush With {
            .ImageSource = New BitmapImage(New Uri("pack://application:,,,/Resources/HDBEmail.png", UriKind.Absolute))
        }
        txtEmail.Background = imgEmail
    End Sub

    Private Sub txtPhone_GotFocus(sender As Object, e As RoutedEventArgs)
        Dim imgPhoneActive As New ImageBrush With {
            .ImageSource = New BitmapImage(New Uri("pack://application:,,,/Resources/HDBPhoneActive.png", UriKind.Absolute))
        }
        txtPhone.Background = imgPhoneActive
        imgPriorityMenu.Visibility = Windows.Visibility.Collapsed
        btnMedium.Visibility = Windows.Visibility.Collapsed
        btnHigh.Visibility = Windows.Visibility.Collapsed
        btnCritical.Visibility = Windows.Visibility.Collapsed
        imgPriority.Source = New BitmapImage(New Uri("pack://application:,,,/Resources/HDBPriority.png", UriKind.Absolute))
    End Sub
    Private Sub txtPhone_LostFocus(sender As Object, e As RoutedEventArgs)
        Dim imgPhone As New ImageBrush With {
            .ImageSource = New BitmapImage(New Uri("pack://application:,,,/Resources/HDBPhone.png", UriKind.Absolute))
        }
        txtPhone.Background = imgPhone
    End Sub

    Private Sub txtSubject_GotFocus(sender As Object, e As RoutedEventArgs)
        Dim imgSubjectActive As New ImageBrush With {
            .ImageSource = New BitmapImage(New Uri("pack://application:,,,/Resources/HDBSubjectActive.png", UriKind.Absolute))
        }
        txtSubject.Background = imgSubjectActive
        imgPriorityMenu.Visibility = Windows.Visibility.Collapsed
        btnMedium.Visibility = Windows.Visibility.Collapsed
        btnHigh.Visibility = Windows.Visibility.Collapsed
        btnCritical.Visibility = Windows.Visibility.Collapsed
        imgPriority.Source = New BitmapImage(New Uri("pack://application:,,,/Resources/HDBPriority.png", UriKind.Absolute))
    End Sub
    Private Sub txtSubject_LostFocus(sender As Object, e As RoutedEventArgs)
        Dim imgSubject As New ImageBrush With {
            .ImageSource = New BitmapImage(New Uri("pack://application:,,,/Resources/HDBSubject.png", UriKind.Absolute))
        }
        txtSubject.Background = imgSubject
    End Sub

    Private Sub txtDescription_GotFocus(sender As Object, e As RoutedEventArgs)
        Dim imgDescriptionActive As New ImageBrush With {
            .ImageSource = New BitmapImage(New Uri("pack://application:,,,/Resources/HDBDescriptionActive.png", UriKind.Absolute))
        }
        txtDescription.Background = imgDescriptionActive
        imgPriorityMenu.Visibility = Windows.Visibility.Collapsed
        btnMedium.Visibility = Windows.Visibility.Collapsed
        btnHigh.Visibility = Windows.Visibility.Collapsed
        btnCritical.Visibility = Windows.Visibility.Collapsed
        imgPriority.Source = New BitmapImage(New Uri("pack://application:,,,/Resources/HDBPriority.png", UriKind.Absolute))
    End Sub
    Private Sub txtDescription_LostFocus(sender As Object, e As RoutedEventArgs)
        Dim imgDescription As New ImageBrush With {
            .ImageSource = New BitmapImage(New Uri("pack://application:,,,/Resources/HDBDescription.png", UriKind.Absolute))
        }
        txtDescription.Background = imgDescription
    End Sub

    ''' <summary>
    ''' Lets the user drag the borderless window by pressing the left button anywhere on its surface
    ''' that does not handle the press itself, and also closes an open priority dropdown.
    ''' </summary>
    Private Sub MainWindow_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles Me.MouseDown
        If e.LeftButton = Input.MouseButtonState.Pressed Then
            ReleaseCapture()
            ' Sending WM_NCLBUTTONDOWN with HT_CAPTION makes Windows start its normal window-move
            ' loop, as if the title bar had been pressed; the handle comes from
            ' WindowInteropHelper because WPF windows expose no HWND directly.
            SendMessage(New System.Windows.Interop.WindowInteropHelper(Me).Handle, WM_NCLBUTTONDOWN, CType(HT_CAPTION, IntPtr), IntPtr.Zero)
            If imgPriorityMenu.Visibility = Windows.Visibility.Visible Then
                imgPriorityMenu.Visibility = Windows.Visibility.Collapsed
                btnMedium.Visibility = Windows.Visibility.Collapsed
                btnHigh.Visibility = Windows.Visibility.Collapsed
                btnCritical.Visibility = Windows.Visibility.Collapsed
                imgPriority.Source = New BitmapImage(New Uri("pack://application:,,,/Resources/HDBPriority.png", UriKind.Absolute)) 'MouseDown
            End If
        End If
    End Sub
    ''' <summary>
    ''' Close raises the normal closing sequence; no registry or form state is saved on this path.
    ''' </summary>
    Private Sub btnExit_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnExit.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Each TextChanged handler shows the overlaid placeholder label only while its box is empty;
    ''' Hidden keeps the label's layout space, unlike Collapsed.
    ''' </summary>
    Private Sub txtName_TextChanged(sender As Object, e As TextChangedEventArgs) Handles txtName.TextChanged
        If txtName.Text = "" Then
            lblName.Visibility = Windows.Visibility.Visible
        Else
            lblName.Visibility = Windows.Visibility.Hidden
        End If
    End Sub

    Private Sub txtEmail_TextChanged(sender As Object, e As TextChangedEventArgs) Handles txtEmail.TextChanged
        If txtEmail.Text = "" Then
            lblEmail.Visibility = Windows.Visibility.Visible
        Else
            lblEmail.Visibility = Windows.Visibility.Hidden
        End If
    End Sub

    Private Sub txtPhone_TextChanged(sender As Object, e As TextChangedEventArgs) Handles txtPhone.TextChanged
        If txtPhone.Text = "" Then
            lblPhone.Visibility = Windows.Visibility.Visible
        Else
            lblPhone.Visibility = Windows.Visibility.Hidden
        End If
    End Sub

    Private Sub txtSubject_TextChanged(sender As Object, e As TextChangedEventArgs) Handles txtSubject.TextChanged
        If txtSubject.Text = "" Then
            lblSubject.Visibility = Windows.Visibility.Visible
        Else
            lblSubject.Visibility = Windows.Visibility.Hidden
        End If
    End Sub

    Private Sub txtDescription_TextChanged(sender As Object, e As TextChangedEventArgs) Handles txtDescription.TextChanged
        If txtDescription.Text = "" Then
            lblDescription.Visibility = Windows.Visibility.Visible
        Else
            lblDescription.Visibility = Windows.Visibility.Hidden
        End If
    End Sub

    'DOCUMENTED SOLUTION FOR SCREENSHOT ON MULTI-MONITOR SETUP
    <StructLayout(LayoutKind.Sequential)>
    Private Structure RECT
        ''' <summary>
        ''' Mirrors the Win32 RECT in virtual-screen pixels; Right and Bottom are exclusive, so
        ''' Right minus Left is the width, and sequential layout keeps the field order the native
        ''' call expects.
        ''' </summary>
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
    End Structure

    <StructLayout(LayoutKind.Sequential)>
    Private Structure MONITORINFO
        ''' <summary>
        ''' cbSize must be set to the marshalled size before GetMonitorInfo is called, which
        ''' MonitorEnum does; rcMonitor holds the full monitor bounds and rcWork the area without
        ''' taskbars.
        ''' </summary>
        Public cbSize As Integer
        Public rcMonitor As RECT
        Public rcWork As RECT
        Public dwFlags As Integer
    End Structure

    ''' <summary>
    ''' Matches the native callback signature; EnumDisplayMonitors calls it once per monitor and
    ''' stops when it returns False.
    ''' </summary>
    Private Delegate Function MonitorEnumProc(ByVal hMonitor As IntPtr, ByVal hdcMonitor As IntPtr, ByRef lprcMonitor As RECT, ByVal dwData As IntPtr) As Boolean

    ''' <summary>
    ''' Called with a null DC and null clip rectangle, this enumerates every display monitor on the
    ''' desktop.
    ''' </summary>
    <DllImport("user32.dll")>
    Private Shared Function EnumDisplayMonitors(ByVal hdc As IntPtr, ByVal lprcClip As IntPtr, ByVal lpfnEnum As MonitorEnumProc, ByVal dwData As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' Fills a MONITORINFO passed by reference; the struct's cbSize field tells the API which
    ''' layout it was given.
    ''' </summary>
    <DllImport("user32.dll")>
    Private Shared Function GetMonitorInfo(ByVal hMonitor As IntPtr, ByRef lpmi As MONITORINFO) As Boolean
    End Function

    ''' <summary>
    ''' GetDC with a null window handle returns a device context for the whole screen, which the
    ''' capture loop copies from.
    ''' </summary>
    <DllImport("user32.dll")>
    Private Shared Function GetDC(ByVal hWnd As IntPtr) As IntPtr
    End Function

    <DllImport("user32.dll")>
    Private Shared Function ReleaseDC(ByVal hWnd As IntPtr, ByVal hdc As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' Copies a pixel block from a source DC to a destination DC; the raster operation code decides
    ''' how source and destination combine.
    ''' </summary>
    <DllImport("gdi32.dll")>
    Private Shared Function BitBlt(ByVal hdcDest As IntPtr, ByVal nXDest As Integer, ByVal nYDest As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hdcSrc As IntPtr, ByVal nXSrc As Integer, ByVal nYSrc As Integer, ByVal dwRop As UInteger) As Boolean
    End Function

    ''' <summary>
    ''' SRCCOPY makes BitBlt copy source pixels straight to the destination, ignoring the existing
    ''' destination pixels.
    ''' </summary>
    Private Const SRCCOPY As UInteger = &HCC0020UI
    ''' <summary>
    ''' "emptyPath" is the sentinel for "nothing attached"; the label logic and btnSubmit_Click both
    ''' compare against it, so any change must use the same string everywhere.
    ''' </summary>
    Private screenshotPath As String = "emptyPath"
    Private attachmentPath As String = "emptyPath"
    ''' <summary>
    ''' One dialog instance is kept for the window's lifetime because the screenshot handler later
    ''' reads SafeFileName from it to build the label text for the last chosen file.
    ''' </summary>
    Private fileAttach As OpenFileDialog = New OpenFileDialog()
    ''' <summary>
    ''' Filled by MonitorEnum during EnumDisplayMonitors and cleared before each capture, so it
    ''' always holds the monitors present at the latest screenshot.
    ''' </summary>
    Private monitors As New List(Of RECT)
    ''' <summary>
    ''' Captures every monitor into one PNG in the temp folder, hiding this window during capture,
    ''' then records the path and updates the consent label for screenshot-only or
    ''' screenshot-plus-file.
    ''' </summary>
    Private Sub btnScreenshot_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnScreenshot.Click
        monitors.Clear()
        ' The enumeration runs synchronously, so monitors is complete when this call returns; the
        ' Max and Min calls below need at least one entry.
        EnumDisplayMonitors(IntPtr.Zero, IntPtr.Zero, AddressOf MonitorEnum, IntPtr.Zero)
        ' The canvas spans the bounding box of all monitors. Example: a 1920x1080 primary at (0,0)
        ' and a 1280x1024 monitor to its left at (-1280,0) give width 1920 - (-1280) = 3200 and
        ' height 1080 - 0 = 1080.
        Dim totalWidth As Integer = monitors.Max(Function(m) m.Right) - monitors.Min(Function(m) m.Left)
        Dim totalHeight As Integer = monitors.Max(Function(m) m.Bottom) - monitors.Min(Function(m) m.Top)
        ' The file name is fixed, so each capture replaces the previous one and only one
        ' screenshot is ever attached.
        Dim screenshotFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "Screenshot.png")
        If IO.File.Exists(screenshotFile) Then
            IO.File.Delete(screenshotFile)
        End If
        Using bitmap As New Bitmap(totalWidth, totalHeight, System.Drawing.Imaging.PixelFormat.Format32bppArgb)
            Using g As Graphics = Graphics.FromImage(bitmap)
                ' The canvas starts transparent, so areas the bounding box covers but no monitor
                ' does stay empty; in the example above, the bottom 56 rows under the
                ' 1024-pixel-high monitor stay transparent.
                g.Clear(System.Drawing.Color.Transparent)
                ' The window is hidden before the screen DC is read so it does not appear in the
                ' capture, and shown again once every monitor has been copied.
                Me.Hide()
                Dim hdcScreen As IntPtr = GetDC(IntPtr.Zero)
                For Each monitor As RECT In monitors
                    Dim width As Integer = monitor.Right - monitor.Left
                    Dim height As Integer = monitor.Bottom - monitor.Top
                    ' Monitor positions can be negative, so each offset is shifted by the leftmost
                    ' and topmost edges; in the example the left monitor lands at x = 0 and the
                    ' primary at x = 0 - (-1280) = 1280.
                    Dim x As Integer = monitor.Left - monitors.Min(Function(m) m.Left)
                    Dim y As Integer = monitor.Top - monitors.Min(Function(m) m.Top)
                    Using bitmapMonitor As New Bitmap(width, height, System.Drawing.Imaging.PixelFormat.Format32bppArgb)
                        Using gMonitor As Graphics = Graphics.FromImage(bitmapMonitor)
                            Dim hdcDest As IntPtr = gMonitor.GetHdc()
                            ' Copies from the monitor's virtual-screen position in the screen DC
                            ' into the top-left corner of that monitor's own bitmap.
                            BitBlt(hdcDest, 0, 0, width, height, hdcScreen, monitor.Left, monitor.Top, SRCCOPY)
                            ' The HDC must be released before the Graphics is disposed or before
                            ' GDI+ draws with it again, because GDI+ locks the Graphics while the
                            ' HDC is out.
                            gMonitor.ReleaseHdc(hdcDest)
                        End Using
                        g.DrawImage(bitmapMonitor, x, y)
                    End Using
                Next
                ' The screen DC taken by GetDC is released once, after all monitors are copied,
                ' and the window is shown before the PNG is written.
                ReleaseDC(IntPtr.Zero, hdcScreen)
                Me.Show()
            End Using
            ' The bitmap is saved after its Graphics is disposed, so every drawing call has
            ' finished.
            bitmap.Save(screenshotFile, ImageFormat.Png)
        End Using
        ' From here screenshotPath is no longer the sentinel, so the first check runs only if a
        ' file is also attached; otherwise the second check shows the screenshot-only text.
        screenshotPath = screenshotFile
        If attachmentPath <> "emptyPath" And screenshotPath <> "emptyPath" Then
            Dim fileNameNoExt As String = IO.Path.GetFileNameWithoutExtension(fileAttach.SafeFileName)
            Dim fileNameExt As String = IO.Path.GetExtension(fileAttach.SafeFileName)
            ' Long file names are cut to 15 characters before the extension. Example:
            ' "ProjectBudgetSummaryDraft.xlsx" becomes "ProjectBudgetSu.xlsx".
            lblConsent.Content = My.Resources.BothAttachedBegin + fileNameNoExt.Substring(0, Math.Min(15, fileNameNoExt.Length)) + fileNameExt + My.Resources.BothAttachedEnd
            lblConsent.Visibility = Windows.Visibility.Visible
        End If
        If attachmentPath = "emptyPath" Then
            lblConsent.Content = My.Resources.AttachedScreenshot
            lblConsent.Visibility = Windows.Visibility.Visible
        End If
    End Sub
    ''' <summary>
    ''' Runs once per monitor during EnumDisplayMonitors and stores its bounds; the lprcMonitor
    ''' argument is ignored in favour of the bounds GetMonitorInfo returns.
    ''' </summary>
    Private Function MonitorEnum(ByVal hMonitor As IntPtr, ByVal hdcMonitor As IntPtr, ByRef lprcMonitor As RECT, ByVal dwData As IntPtr) As Boolean
        Dim mi As New MONITORINFO()
        ' Without cbSize set to the struct's marshalled size, GetMonitorInfo would not accept the
        ' struct.
        mi.cbSize = Marshal.SizeOf(mi)
        GetMonitorInfo(hMonitor, mi)
        ' rcMonitor is used instead of rcWork so taskbars and docked bars are included in the
        ' capture.
        monitors.Add(mi.rcMonitor)
        ' Returning True tells Windows to continue to the next monitor.
        Return True
    End Function

    ''' <summary>
    ''' Lets the user pick one file, rejects files over the size limit, and updates the consent
    ''' label to show whatever is now attached: the screenshot, the file, both, or nothing.
    ''' </summary>
    Private Sub btnAttachment_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnAttachment.Click
        ' ShowDialog returns a nullable Boolean; anything other than True, including a cancelled
        ' dialog, goes to the Else branch and clears any earlier attachment.
        Dim dialogResult As Boolean? = fileAttach.ShowDialog()
        If dialogResult = True Then
            attachmentPath = fileAttach.FileName
            If Not String.IsNullOrEmpty(attachmentPath) Then
                Dim fileSize As IO.FileInfo = New IO.FileInfo(attachmentPath)
                ' The test is strictly greater-than, so a file of exactly 10485760 bytes (10 x
                ' 1024 x 1024) is accepted.
                If fileSize.Length > 10485760 Then ' 10MB
                    MessageBox.Show(My.Resources.BigFileSize, My.Resources.BigFileSizeTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
                    ' A rejected file resets the path to the sentinel, so the label falls back to
                    ' the screenshot text or is hidden.
                    attachmentPath = "emptyPath"
                    If screenshotPath <> "emptyPath" Then
                        lblConsent.Content = My.Resources.AttachedScreenshot
                        lblConsent.Visibility = Windows.Visibility.Visible
                    Else
                        lblConsent.Visibility = Windows.Visibility.Collapsed
                    End If
                Else
                    ' Both paths are set here, so the label names the file, cut to 15 characters,
                    ' inside the both-attached text.
                    If attachmentPath <> "emptyPath" And screenshotPath <> "emptyPath" Then
                        Dim fileNameNoExt As String = IO.Path.GetFileNameWithoutExtension(fileAttach.SafeFileName)
                        Dim fileNameExt As String = IO.Path.GetExtension(fileAttach.SafeFileName)
                        lblConsent.Content = My.Resources.BothAttachedBegin + fileNameNoExt.Substring(0, Math.Min(15, fileNameNoExt.Length)) + fileNameExt + My.Resources.BothAttachedEnd
                        lblConsent.Visibility = Windows.Visibility.Visible
                    Else
                        If screenshotPath = "emptyPath" Then
                            Dim fileNameNoExt As String = IO.Path.GetFileNameWithoutExtension(fileAttach.SafeFileName)
                            Dim fileNameExt As String = IO.Path.GetExtension(fileAttach.SafeFileName)
                            ' With no screenshot, the label shows only the file name, cut to 15
                            ' characters, followed by the attachment-added text.
                            lblConsent.Content = fileNameNoExt.Substring(0, Math.Min(15, fileNameNoExt.Length)) + fileNameExt + My.Resources.AttachedAttachment
                            lblConsent.Visibility = Windows.Visibility.Visible
                        End If
                    End If
                End If
            End If
        Else
            ' Cancelling the dialog removes any earlier attachment, not just the new choice.
            attachmentPath = "emptyPath"
            If screenshotPath <> "emptyPath" Then
                lblConsent.Content = My.Resources.AttachedScreenshot
                lblConsent.Visibility = Windows.Visibility.Visible
            Else
                lblConsent.Visibility = Windows.Visibility.Collapsed
            End If
        End If
    End Sub


    ''' <summary>
    ''' Toggles the priority dropdown: the menu image and its three buttons are shown or hidden
    ''' together, and the priority field image switches between its active and normal version.
    ''' </summary>
    Private Sub btnPriority_Click(ByVal sender As Object, e As RoutedEventArgs) Handles btnPriority.Click
        If imgPriorityMenu.Visibility = Windows.Visibility.Visible Then
            imgPriorityMenu.Visibility = Windows.Visibility.Collapsed
            btnMedium.Visibility = Windows.Visibility.Collapsed
            btnHigh.Visibility = Windows.Visibility.Collapsed
            btnCritical.Visibility = Windows.Visibility.Collapsed
            imgPriority.Source = New BitmapImage(New Uri("pack://application:,,,/Resources/HDBPriority.png", UriKind.Absolute)) 'MousePriorityClosing
        Else
            imgPriorityMenu.Visibility = Windows.Visibility.Visible
            btnMedium.Visibility = Windows.Visibility.Visible
            btnHigh.Visibility = Windows.Visibility.Visible
            btnCritical.Visibility = Windows.Visibility.Visible
            imgPriority.Source = New BitmapImage(New Uri("pack://application:,,,/Resources/HDBPriorityActive.png", UriKind.Absolute))
        End If
    End Sub
    ''' <summary>
    ''' Choosing a priority copies the button's text into lblPriority; btnSubmit_Click later
    ''' compares that text with the priority resource strings to get the numeric priority, so button
    ''' content and those resources must match.
    ''' </summary>
    Private Sub btnMedium_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnMedium.Click
        lblPriority.Content = btnMedium.Content
        ' The text turns black to set a chosen value apart from the placeholder's look.
        lblPriority.Foreground = New SolidColorBrush(Colors.Black)
        imgPriorityMenu.Visibility = Windows.Visibility.Collapsed
        btnMedium.Visibility = Windows.Visibility.Collapsed
        btnHigh.Visibility = Windows.Visibility.Collapsed
        btnCritical.Visibility = Windows.Visibility.Collapsed
        imgPriority.Source = New BitmapImage(New Uri("pack://application:,,,/Resources/HDBPriority.png", UriKind.Absolute)) 'MouseMedium
    End Sub
    Private Sub btnHigh_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnHigh.Click
        lblPriority.Content = btnHigh.Content
        lblPriority.Foreground = New SolidColorBrush(Colors.Black)
        imgPriorityMenu.Visibility = Windows.Visibility.Collapsed
        btnMedium.Visibility = Windows.Visibility.Collapsed
        btnHigh.Visibility = Windows.Visibility.Collapsed
        btnCritical.Visibility = Windows.Visibility.Collapsed
        imgPriority.Source = New BitmapImage(New Uri("pack://application:,,,/Resources/HDBPriority.png", UriKind.Absolute)) 'MouseHigh
    End Sub
    Private Sub btnCritical_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnCritical.Click
        lblPriority.Content = btnCritical.Content
        lblPriority.Foreground = New SolidColorBrush(Colors.Black)
        imgPriorityMenu.Visibility = Windows.Visibility.Collapsed
        btnMedium.Visibility = Windows.Visibility.Collapsed
        btnHigh.Visibility = Windows.Visibility.Collapsed
        btnCritical.Visibility = Windows.Visibility.Collapsed
        imgPriority.Source = New BitmapImage(New Uri("pack://application:,,,/Resources/HDBPriority.png", UriKind.Absolute)) 'MouseCritical
    End Sub
    ''' <summary>
    ''' Puts the helpdesk contact address on the clipboard and confirms with a message box.
    ''' </summary>
    Private Sub btnCopyEmail_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnCopyEmail.Click
        Clipboard.SetText("helpdesk@support.example")
        MessageBox.Show(My.Resources.EmailCopied)
    End Sub

    ''' <summary>
    ''' Set once by MainWindow_Load from the token endpoint and sent as the "auth" header on the
    ''' alert and ticket requests; it stays empty if that request fails.
    ''' </summary>
    Private regApiToken As String = ""
    ''' <summary>
    ''' The API base comes from an environment variable when set, otherwise from the fallback;
    ''' endpoint names are appended directly, so the base must end with a slash.
    ''' </summary>
    Private apiUrl As String = If(Environment.GetEnvironmentVariable("ZALRIRIX_API_URL"), "https://api.support.example/")
    Private assembly As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly()
    Private assemblyVersion As Version = assembly.GetName().Version
    ''' <summary>
    ''' Keeps major, minor and build and drops the revision, so the label shows a three-part
    ''' version.
    ''' </summary>
    Private versionWithoutRevision As String = String.Format("{0}.{1}.{2}", assemblyVersion.Major, assemblyVersion.Minor, assemblyVersion.Build)
    ''' <summary>
    ''' Runs once after layout: sets label text, restores saved contact fields, shows the version,
    ''' then makes two Awaited API calls that resume on the UI thread so they can update controls
    ''' directly.
    ''' </summary>
    Private Async Sub MainWindow_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Loaded
        'LOCALISATION
        lblName.Content = My.Resources.Name
        lblEmail.Content = My.Resources.Email
        lblPhone.Content = My.Resources.Phone
        ' This placeholder text is also the "no priority chosen" marker: btnSubmit_Click compares
        ' lblPriority.Content against the same resource.
        lblPriority.Content = My.Resources.Priority
        lblSubject.Content = My.Resources.Subject
        lblDescription.Text = My.Resources.Description
        lblHelpdeskRights.Content = My.Resources.Copyright
        lblSubmitStatus.Content = My.Resources.TicketSubmitPending
        btnMedium.Content = My.Resources.MediumPriority
        btnHigh.Content = My.Resources.HighPriority
        btnCritical.Content = My.Resources.CriticalPriority

        'Images that arent changed unless hover/etc
        imgScreenshot.Source = New BitmapImage(New Uri(My.Resources.ScreenshotButton, UriKind.Absolute))
        imgAttachment.Source = New BitmapImage(New Uri(My.Resources.AttachmentButton, UriKind.Absolute))
        imgSubmit.Source = New BitmapImage(New Uri(My.Resources.SubmitButton, UriKind.Absolute))

        'BACKEND CODE FOR 'REMEMBER ME'
        Dim regKey As String = "SOFTWARE\SYMENIA\Helpdesk"
        Dim regPathName As String = "Name"
        Dim regPathEmail As String = "Email"
        Dim regPathPhone As String = "Phone"

        ' CreateSubKey opens the per-user key, or creates it on first run, so reading never fails
        ' for lack of the key.
        Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(regKey)
            If key IsNot Nothing Then
                ' Missing values are seeded with empty strings so the reads below and later runs
                ' find every value present.
                If key.GetValue(regPathName) Is Nothing Then
                    key.SetValue(regPathName, "")
                End If

                If key.GetValue(regPathEmail) Is Nothing Then
                    key.SetValue(regPathEmail, "")
                End If

                If key.GetValue(regPathPhone) Is Nothing Then
                    key.SetValue(regPathPhone, "")
                End If
            End If

            ' Filling the boxes raises TextChanged, which hides the placeholder label of each
            ' field restored with text.
            txtName.Text = key.GetValue(regPathName)?.ToString()
            txtEmail.Text = key.GetValue(regPathEmail)?.ToString()
            txtPhone.Text = key.GetValue(regPathPhone)?.ToString()
        End Using

        'VERSION LABEL
        lblHelpdeskVersion.Content = "VERSION " + versionWithoutRevision

        'REMOTE SERVICE API
        'GETTING SUPPOR CENTER AUTH TOKEN
        Using client = New HttpClient()
            ' Both headers are sent on the token request; the whole response body is then taken as
            ' the token, whatever the status code.
            client.DefaultRequestHeaders.Add("computerName", Environment.MachineName)
            client.DefaultRequestHeaders.Add("appLaunch", "True")
            Try
                ' Any failure, including no network, is swallowed, leaving regApiToken empty and
                ' the window usable.
                Dim response = Await client.GetAsync(apiUrl + "zalririx-token")
                regApiToken = Await response.Content.ReadAsStringAsync()
            Catch ex As Exception
                'Nothing to catch here
            End Try
        End Using

        'HELPDESK ALERT
        Using client = New HttpClient()
            ' The token from the first request is sent here, so the alert call must run after the
            ' token call finishes.
            client.DefaultRequestHeaders.Add("auth", regApiToken)
            Try
                Dim response = Await client.GetAsync(apiUrl + "zalririx-alert")
                ' A non-success status throws into the empty Catch, so the alert stays hidden.
                response.EnsureSuccessStatusCode()
                Dim alert As String = Await response.Content.ReadAsStringAsync()
                If Not alert.Contains("Workflow") Then 'Used to avoid unjust SIEM alarms
                    lblAlert.Content = alert
                    lblAlert.Visibility = Windows.Visibility.Visible
                    imgAlert.Visibility = Windows.Visibility.Visible
                End If
            Catch ex As Exception
                'Nothing to catch here
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Validates all fields, saves contact details to the registry, then posts the ticket; a
    ''' BadRequest reply can be confirmed by the user and re-sent to a bypass endpoint.
    ''' </summary>
    Private Async Sub btnSubmit_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnSubmit.Click
        ' The pattern needs a local part, an @, a domain with at least one dot, and a final suffix
        ' of 2 to 6 letters; a domain ending in a seven-letter suffix fails.
        Dim isValidEmail As Boolean = Regex.IsMatch(txtEmail.Text, "^[A-Za-z0-9._%+-]+@[A-Za-z0-9.-]+\.[A-Za-z]{2,6}$")
        Dim missingFields As New List(Of String)()
        If txtName.Text = "" Then
            missingFields.Add(My.Resources.FieldName)
        End If
        If txtEmail.Text = "" Or Not isValidEmail Then
            missingFields.Add(My.Resources.FieldEmail)
        End If
        If txtPhone.Text = "" Then
            missingFields.Add(My.Resources.FieldPhone)
        End If
        ' If the label still shows the placeholder text, no priority was chosen.
        If lblPriority.Content = My.Resources.Priority Then
            missingFields.Add(My.Resources.FieldPriority)
        End If
        If txtSubject.Text = "" Then
            missingFields.Add(My.Resources.FieldSubject)
        End If
        If txtDescription.Text = "" Then
            missingFields.Add(My.Resources.FieldDescription)
        End If
        ' Every failing field is listed in one message, joined with commas, and nothing is saved
        ' or sent.
        If missingFields.Count > 0 Then
            MessageBox.Show(My.Resources.VerifyFields + String.Join(", ", missingFields))
        Else
            'UPDATING REG'S 'REMEMBER ME' KEYS
            Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\SYMENIA\Helpdesk", "Name", txtName.Text, RegistryValueKind.String)
            ' Contact details are written back to the registry before sending, so they are kept
            ' for next launch even if the submission fails.
            Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\SYMENIA\Helpdesk", "Email", txtEmail.Text, RegistryValueKind.String)
            Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\SYMENIA\Helpdesk", "Phone", txtPhone.Text, RegistryValueKind.String)

            '(WEB API JSON) SUBMITTING TICKET THROUGH REST SERVICE API

            'JSON BODY THAT IS TO BE SENT TO THE API
            lblSubmitStatus.Visibility = Windows.Visibility.Visible
            ' The wait cursor and status label stay until a response arrives or an exception is
            ' caught; each branch below resets them.
            Cursor = Cursors.Wait

            ' The sentinel is also sent as the data value when nothing is attached, so the server
            ' receives "emptyPath" rather than an empty field.
            Dim screenshotDataBase64 As String = "emptyPath"
            Dim attachmentDataBase64 As String = "emptyPath"

            Try
                ' Reading the files inside the Try means a missing or locked file ends up in the
                ' general Catch and shows the failure message.
                If Not screenshotPath Is "emptyPath" Then
                    screenshotDataBase64 = Convert.ToBase64String(IO.File.ReadAllBytes(screenshotPath))
                End If

                If Not attachmentPath Is "emptyPath" Then
                    attachmentDataBase64 = Convert.ToBase64String(IO.File.ReadAllBytes(attachmentPath))
                End If


                ' Priority goes out as a string from "1" to "3" by comparing the label text with
                ' the three priority resources; "0" stays only if none match.
                Dim ticketPriority As String = "0"
                If lblPriority.Content = My.Resources.MediumPriority Then
                    ticketPriority = "1"
                End If
                If lblPriority.Content = My.Resources.HighPriority Then
                    ticketPriority = "2"
                End If
                If lblPriority.Content = My.Resources.CriticalPriority Then
                    ticketPriority = "3"
                End If

                ' screenshotName and attachmentName carry the full local paths, not just file
                ' names, and userName is built as domain, backslash, user.
                Dim ticket = New With {.computerName = Environment.MachineName, .userName = Environment.UserDomainName + "\" + Environment.UserName, .name = txtName.Text, .phone = txtPhone.Text, .email = txtEmail.Text, .subject = txtSubject.Text, .description = txtDescription.Text, .priority = ticketPriority, .screenshotData = screenshotDataBase64, .screenshotName = screenshotPath, .attachmentData = attachmentDataBase64, .attachmentName = attachmentPath}
                Dim ticketJson As String = JsonConvert.SerializeObject(ticket)

                'FINAL API CALL
                Using client = New HttpClient()
                    ' The same client and auth header are reused for the bypass request below.
                    client.DefaultRequestHeaders.Add("auth", regApiToken)
                    Using content As New StringContent(ticketJson, Encoding.UTF8, "application/json")
                        ' The response body is read whatever the status: on success it is the
                        ' ticket id, and on BadRequest it is inserted into the confirmation
                        ' prompt.
                        Dim response = Await client.PostAsync(apiUrl + "zalririx-ticket", content)
                        Dim ticketId As String = Await response.Content.ReadAsStringAsync()
                        ' The cursor is reset here, before branching, so the failure branches need
                        ' not reset it again, except where the bypass sets it back to Wait.
                        Cursor = Cursors.Arrow
                        ' On success the window closes right after the confirmation message.
                        If response.IsSuccessStatusCode = True Then
                            lblSubmitStatus.Visibility = Windows.Visibility.Collapsed
                            MessageBox.Show(My.Resources.TicketSubmittedBegin + Environment.NewLine + Environment.NewLine + My.Resources.TicketSubmittedMiddle + ticketId + "!" + Environment.NewLine + Environment.NewLine + My.Resources.TicketSubmittedEnd)
                            Me.Close()
                        Else
                            ' Only BadRequest offers the bypass; any other failure status shows
                            ' the generic failure message.
                            If response.StatusCode = Net.HttpStatusCode.BadRequest Then
                                ' Answering Yes re-posts the same JSON to the bypass endpoint; the
                                ' response body of that call is shown as the ticket id.
                                If MessageBox.Show(My.Resources.ContactNotFoundBegin + ticketId + My.Resources.ContactNotFoundEnd, "Confirmation", MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.Yes Then
                                    lblSubmitStatus.Visibility = Windows.Visibility.Visible
                                    Cursor = Cursors.Wait
                                    Using contentBypass As New StringContent(ticketJson, Encoding.UTF8, "application/json")
                                        Dim responseBypass = Await client.PostAsync(apiUrl + "zalririx-ticketbypass", contentBypass)
                                        Dim ticketBypassId As String = Await responseBypass.Content.ReadAsStringAsync()
                                        If responseBypass.IsSuccessStatusCode = True Then
                                            lblSubmitStatus.Visibility = Windows.Visibility.Collapsed
                                            Cursor = Cursors.Arrow
                                            MessageBox.Show(My.Resources.TicketSubmittedBegin + Environment.NewLine + Environment.NewLine + My.Resources.TicketSubmittedMiddle + ticketBypassId + "!" + Environment.NewLine + Environment.NewLine + My.Resources.TicketSubmittedEnd)
                                            Me.Close()
                                        Else
                                            Cursor = Cursors.Arrow
                                            lblSubmitStatus.Visibility = Windows.Visibility.Collapsed
                                            MessageBox.Show(My.Resources.TicketSubmitFail)
                                        End If
                                    End Using
                                Else
                                    ' Answering No just clears the busy state, leaving the form
                                    ' filled so the user can edit and resubmit.
                                    Cursor = Cursors.Arrow
                                    lblSubmitStatus.Visibility = Windows.Visibility.Collapsed
                                End If
                            Else
                                ' The cursor was already reset before the status check, so only
                                ' the status label is cleared here.
                                lblSubmitStatus.Visibility = Windows.Visibility.Collapsed
                                MessageBox.Show(My.Resources.TicketSubmitFail)
                            End If
                        End If
                    End Using
                End Using
            Catch ex As HttpRequestException
                ' Network and HTTP failures get the same cleanup and message as any other
                ' exception.
                Cursor = Cursors.Arrow
                lblSubmitStatus.Visibility = Windows.Visibility.Collapsed
                MessageBox.Show(My.Resources.TicketSubmitFail)
            Catch ex As Exception
                ' Catches everything else, such as unreadable attachment files or serialisation
                ' errors, with the same cleanup and generic failure message.
                Cursor = Cursors.Arrow
                lblSubmitStatus.Visibility = Windows.Visibility.Collapsed
                MessageBox.Show(My.Resources.TicketSubmitFail)
            End Try
        End If

    End Sub

End Class
