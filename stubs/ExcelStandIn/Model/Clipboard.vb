' Stand-in for Excel's part of the Windows clipboard: Range.Copy puts the copied range there in
' Excel's "Link" format ("Excel" NUL "[book]sheet" NUL "R1C1:R2C2" NUL NUL), through user32 and
' kernel32 (stubs/win32 here); ending copy mode empties the clipboard.
Imports System.Runtime.InteropServices

Namespace NetOffice.ExcelApi

    Friend Module LinkClipboard

        <DllImport("user32.dll", EntryPoint:="RegisterClipboardFormatW", ExactSpelling:=True, CharSet:=CharSet.Unicode)>
        Private Function RegisterClipboardFormat(lpString As String) As UInteger
        End Function
        <DllImport("user32.dll")>
        Private Function OpenClipboard(hWndNewOwner As IntPtr) As Boolean
        End Function
        <DllImport("user32.dll")>
        Private Function CloseClipboard() As Boolean
        End Function
        <DllImport("user32.dll")>
        Private Function EmptyClipboard() As Boolean
        End Function
        <DllImport("user32.dll")>
        Private Function SetClipboardData(uFormat As UInteger, hMem As IntPtr) As IntPtr
        End Function
        <DllImport("kernel32.dll")>
        Private Function GlobalAlloc(uFlags As UInteger, dwBytes As UIntPtr) As IntPtr
        End Function
        <DllImport("kernel32.dll")>
        Private Function GlobalLock(hMem As IntPtr) As IntPtr
        End Function
        <DllImport("kernel32.dll")>
        Private Function GlobalUnlock(hMem As IntPtr) As Boolean
        End Function

        Private Const GMEM_MOVEABLE As UInteger = 2

        ' source: "[book]sheet"; address: the range in R1C1 form.
        Friend Sub Put(source As String, address As String)
            Dim bytes = System.Text.Encoding.Default.GetBytes("Excel" & vbNullChar & source & vbNullChar & address & vbNullChar & vbNullChar)
            Try
                Dim format = RegisterClipboardFormat("Link")
                If format = 0 OrElse Not OpenClipboard(IntPtr.Zero) Then Exit Sub
                Try
                    EmptyClipboard()
                    Dim mem = GlobalAlloc(GMEM_MOVEABLE, New UIntPtr(CUInt(bytes.Length)))
                    Dim p = GlobalLock(mem)
                    If p = IntPtr.Zero Then Exit Sub
                    Marshal.Copy(bytes, 0, p, bytes.Length)
                    GlobalUnlock(mem)
                    SetClipboardData(format, mem)
                Finally
                    CloseClipboard()
                End Try
            Catch ex As Exception When TypeOf ex Is DllNotFoundException OrElse TypeOf ex Is EntryPointNotFoundException
                ' No clipboard in this process: copy mode still holds the source range.
            End Try
        End Sub

        Friend Sub Clear()
            Try
                If Not OpenClipboard(IntPtr.Zero) Then Exit Sub
                EmptyClipboard()
                CloseClipboard()
            Catch ex As Exception When TypeOf ex Is DllNotFoundException OrElse TypeOf ex Is EntryPointNotFoundException
            End Try
        End Sub

    End Module

End Namespace
