' Runs a self-test of the local heap: it allocates a 1 KB fixed block, fills every byte with 240,
' reads each byte back, then frees the block. Progress and outcome are reported through the ByRef
' text as each step starts. The imports match those in MarshalPda but leave out SetLastError.
Imports System
Imports System.Runtime.InteropServices
Public Class Memory
    Public Const LMEM_FIXED As Integer = 0
    Public Const LMEM_ZEROINIT As Integer = 64
    Public Const LMEM_MOVEABLE As Integer = 2
    ''' <summary>
    ''' Flag for LocalReAlloc calls that change a block's attributes rather than its size.
    ''' </summary>
    Public Const LMEM_MODIFY As Integer = 128
    <DllImport("coredll.dll")> _
    Public Shared Function LocalAlloc(ByVal uFlags As Integer, ByVal uBytes As Integer) As IntPtr
    End Function
    <DllImport("coredll.dll")> _
    Public Shared Function LocalFree(ByVal hMem As IntPtr) As IntPtr
    End Function
    <DllImport("coredll.dll")> _
    Public Shared Function LocalReAlloc(ByVal hMem As IntPtr, ByVal uBytes As Integer, ByVal fuFlags As Integer) As IntPtr
    End Function
    ''' <summary>
    ''' showLine is ByRef, so the caller reads the last status text set here.
    ''' </summary>
    Public Shared Sub TestProc(ByRef showLine As String)
        Dim ptrLocal As IntPtr = IntPtr.Zero
        Dim index As Integer

        ' ALLOCATION

        ' Allocate 1K local heap block
        showLine = "Allocating 1KB..."
        ' LMEM_FIXED without LMEM_ZEROINIT leaves the contents undefined until the write loop
        ' fills them.
        ptrLocal = LocalAlloc(LMEM_FIXED, 1024)
        If ptrLocal.ToInt32 <> IntPtr.Zero.ToInt32 Then
            ' MARSHALLING

            ' Write data to pointer
            showLine = "Marshalling bytes to pointer..."

            For index = 0 To 1023
                Marshal.WriteByte(ptrLocal, index, 240)
            Next
            ' Test data was marshalled correctly
            showLine = "Testing marshalled bytes..."

            For index = 0 To 1023
                ' Stops at the first byte that does not read back as 240.
                If Marshal.ReadByte(ptrLocal, index) <> 240 Then
                    showLine = "FAILURE: Data not marshalled properly"
                    Exit For
                End If
            Next

            ' FREEING

            ' Deallocate the local heap memory
            showLine = "Freeing allocated pointer..."
            ' LocalFree returns zero on success, so the pointer is replaced by the result and
            ' tested against zero. The block is freed whether or not verification passed, and the
            ' final text reports only the free step.
            ptrLocal = LocalFree(ptrLocal)
            If ptrLocal.ToInt32 = IntPtr.Zero.ToInt32 Then
                showLine = "Freed successfully"
            Else
                showLine = "FAILURE: Failed to free memory"

            End If
        Else
            showLine = "FAILURE: Allocation of 1KB failed"
        End If

    End Sub
End Class
