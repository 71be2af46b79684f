Imports System.Windows.Forms

''' <summary>
''' Every form of the add-in can be created (designer, resources and stand-ins load).
''' </summary>
Public Class FormTests
    <Fact>
    Public Sub EveryFormCanBeCreated()
        Dim forms As Form() = {New valtebex.PrevWin, New valtebex.BoxProWin, New valtebex.BodyProWin,
                               New valtebex.SubBodyProWin, New valtebex.AddSelectWin, New valtebex.KeyConfWin,
                               New valtebex.frmMoveWin, New valtebex.AboutWin}
        For Each f As Form In forms
            Assert.NotNull(f)
            f.Dispose()
        Next
    End Sub
End Class
