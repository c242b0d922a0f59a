Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.Security.Permissions

Module modWin32
    'Handy constants...
    Public Const CB_GETITEMHEIGHT = &H154
    Public Const HWND_TOPMOST = -1
    Public Const SWP_NOSIZE = &H1
    Public Const SWP_NOMOVE = &H2

    Public Const SW_SHOWNORMAL = 1

    ' Get Device Caps constant.
    Private Const LOGPIXELSX = 88    ' Logical pixels per inch in X
    Private Const LOGPIXELSY = 90    ' Logical pixels per inch in Y

    'direction constants
    Public Const DIRECTION_VERTICAL = 1
    Public Const DIRECTION_HORIZONTAL = 0

    'New pen -
    Public Declare Function CreatePen Lib "gdi32" Alias "CreatePen" (ByVal nPenStyle As Integer, ByVal nWidth As Integer, ByVal crcolor As Integer) As IntPtr
    Public Declare Function SelectObject Lib "gdi32" Alias "SelectObject" (ByVal hdc As IntPtr, ByVal hObject As IntPtr) As IntPtr
    Public Declare Function DeleteObject Lib "gdi32" Alias "DeleteObject" (ByVal hObject As IntPtr) As Integer
    Public Declare Function LineTo Lib "gdi32" Alias "LineTo" (ByVal hdc As IntPtr, ByVal X As Integer, ByVal Y As Integer) As Integer

    'Drawing rectangles...
    Public Declare Function Rectangle Lib "gdi32" Alias "Rectangle" (ByVal hdc As IntPtr, ByVal X1 As Integer, ByVal Y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer) As Integer
    Public Declare Function CreateSolidBrush Lib "gdi32" Alias "CreateSolidBrush" (ByVal crcolor As Integer) As IntPtr

    'keep window on top - set position
    Public Declare Function SetWindowPos Lib "user32" (ByVal hwnd As IntPtr, ByVal hWndInsertAfter As IntPtr, ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer

    'run shell functions...
    Public Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hwnd As IntPtr, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nshowCmd As Integer) As IntPtr

    ' API function declarations.
    Private Declare Function apiGetDC Lib "user32" Alias "GetDC" (ByVal hwnd As IntPtr) As IntPtr
    Private Declare Function apiReleaseDC Lib "user32" Alias "ReleaseDC" (ByVal hwnd As IntPtr, ByVal hdc As IntPtr) As Integer
    Private Declare Function apiGetDeviceCaps Lib "gdi32" Alias "GetDeviceCaps" (ByVal hdc As IntPtr, ByVal nIndex As Integer) As Integer
    Private Declare Function MoveWindow Lib "user32" Alias "MoveWindow" (ByVal hwnd As IntPtr, ByVal X As Integer, ByVal Y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal bRepaint As Integer) As Integer

    ' Returns a number formatted to the required number of significant figures using String functions
    Public Function FormatSF(ByVal dblInput As Double, ByVal intSF As Integer) As String

        Dim strTmp As String
        Dim intPwr, intSign As Integer

        ' Zero is handled here because Log10(0) is negative infinity.
        If dblInput = 0 Then
            FormatSF = CStr(0)
        Else
            intSign = Math.Sign(dblInput)
            ' This is the decimal exponent of the leading digit, floored. For example, 1234.5
            ' gives 3, and 0.0456 gives -2.
            intPwr = Int(Math.Log10(Math.Abs(dblInput)))
            ' Shifts so that intSF digits sit before the point, then rounds half to even. For
            ' example, 1234.5 with 3 figures gives 123.45, which rounds to 123.
            strTmp = CStr(Math.Round(dblInput * 10 ^ (intSF - 1 - intPwr)))
            ' Shifts back. Continuing the example, 123 times 10 gives 1230.
            strTmp = CStr(CDbl(strTmp) * 10 ^ (intPwr - (intSF - 1)))

            If InStr(strTmp, ".") = 0 Then
                ' Whole results with fewer than intSF digits get decimals from FormatNumber; a
                ' minus sign is no digit. For example, 5 with 3 figures becomes "5.00".
                If Len(strTmp.TrimStart("-"c)) < intSF Then
                    strTmp = FormatNumber(CDbl(strTmp), intSF - Len(strTmp.TrimStart("-"c)))
                End If
            ElseIf Math.Abs(CDbl(strTmp)) >= 1 Then
                ' Fractional results of one or more get trailing zeros until intSF digits show.
                ' For example, 1.5 with 4 figures becomes "1.500".
                Do While Len(Replace(strTmp.TrimStart("-"c), ".", "")) < intSF
                    strTmp = strTmp & "0"
                Loop
            End If
            'pad with trailing zeros after a decimal point, but not onto an exponent such as "1.2E-05"
            If intSF > 1 And Math.Abs(CDbl(strTmp)) < 1 And InStr(strTmp, "E") = 0 Then
                ' Appends zeros until the character intSF from the end is a significant digit. For
                ' example, "0.5" with 3 figures becomes "0.500".
                Do Until Left(Right(strTmp, intSF), 1) <> "0" And Left(Right(strTmp, intSF), 1) <> "." And Left(Right(strTmp, intSF), 1) <> "-"
                    strTmp = strTmp & "0"
                Loop
            End If

            FormatSF = strTmp
        End If

    End Function

End Module
