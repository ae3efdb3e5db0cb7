' Wraps the device's local-heap calls as shared helpers for handing unmanaged memory to native
' code. The nested WinApi class holds the imports and flags, and both classes have private
' constructors, so neither is instantiated. Blocks come from AllocHLocal, zero-filled because LPTR
' combines the fixed and zero-init flags. They may be resized with ReAllocHLocal and are released
' with FreeHLocal.
Imports System
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Public NotInheritable Class MarshalPda


    Private Class WinApi

        Public Const LMEM_FIXED As Long = &H0

        Public Const LMEM_MOVEABLE As Long = &H2

        Public Const LMEM_ZEROINIT As Long = &H40

        Public Const LPTR As Long = (LMEM_FIXED Or LMEM_ZEROINIT)



        <DllImport("coredll.dll", SetLastError:=True)> _
        Public Shared Function LocalAlloc(ByVal uFlags As Integer, ByVal uBytes As Integer) As IntPtr

        End Function

        <DllImport("coredll.dll", SetLastError:=True)> _
        Public Shared Function LocalFree(ByVal hMem As IntPtr) As IntPtr

        End Function

        <DllImport("coredll.dll", SetLastError:=True)> _
        Public Shared Function LocalReAlloc(ByVal hMem As IntPtr, ByVal uBytes As Integer, ByVal fuFlags As Integer) As IntPtr

    End Function

        Private Sub New()

        End Sub

    End Class


    Private Sub New()

    End Sub



    Public Shared Function AllocHLocal(ByVal cb As Integer) As IntPtr

        ' Any exception is swallowed and the function falls through, returning IntPtr.Zero, which
        ' the callers here treat as failure.
        Try
            Dim hLocal As IntPtr = WinApi.LocalAlloc(WinApi.LPTR, cb)
            Return hLocal
        Catch ex As Exception
        End Try


    End Function

    Public Shared Sub FreeHLocal(ByVal hlocal As System.IntPtr)

        If hlocal.ToInt32() <> 0 Then
            ' LocalFree returns zero on success; any other result throws with the error code
            ' recorded through SetLastError. Clearing hlocal changes only the ByVal copy, not the
            ' caller's variable.
            If WinApi.LocalFree(hlocal).ToInt32() <> 0 Then
                Throw New System.ComponentModel.Win32Exception(System.Runtime.InteropServices.Marshal.GetLastWin32Error())
            Else
                hlocal = IntPtr.Zero
            End If
        End If

    End Sub


    Public Shared Function ReAllocHLocal(ByVal pv As IntPtr, ByVal cb As Integer) As IntPtr

        ' MOVEABLE lets the block move, so the returned handle replaces pv; a zero result throws
        ' instead.
        Dim newhandle As IntPtr = WinApi.LocalReAlloc(pv, cb, WinApi.LMEM_MOVEABLE)
        If newhandle.ToInt32() = 0 Then
            Throw New System.OutOfMemoryException
        End If
        Return newhandle

    End Function

    Public Shared Function StringToHLocalUni(ByVal s As String) As IntPtr

        If s Is Nothing Then
            Return IntPtr.Zero
        End If


        Dim length As Integer = s.Length


        ' Two bytes per UTF-16 character plus two for the terminator, so "abc" takes 8 bytes; the
        ' last two stay zero from the zero-init allocation and end the string.
        Dim size As Integer = 2 * (1 + length)


        Dim hlocal As IntPtr = AllocHLocal(size)
        If hlocal.ToInt32() = 0 Then
            Throw New System.OutOfMemoryException
        End If


        Marshal.Copy(s.ToCharArray(), 0, hlocal, s.Length)

        Return hlocal


    End Function


    Public Shared Function IntToHLocalUni(ByVal s As Integer) As IntPtr

        If s = 0 Then
            Return IntPtr.Zero
        End If


        Dim length As Integer = Marshal.SizeOf(s)


        ' Marshal.SizeOf of an Integer is 4, so any non-zero value gets a zero-filled block of 2 *
        ' (1 + 4) = 10 bytes.
        Dim size As Integer = 2 * (1 + length)


        Dim hlocal As IntPtr = AllocHLocal(size)
        If hlocal.ToInt32() = 0 Then
            Throw New System.OutOfMemoryException
        End If


        Return hlocal


    End Function

End Class
