' Stand-in for Microsoft.VisualBasic.Compatibility.VB6.LabelArray from the VB6 compatibility library
' (Microsoft.VisualBasic.Compatibility.dll), which is not to be had here. Only what AboutWin.Designer.vb
' calls: a component that keeps the labels of a VB6 control array by index.
Namespace Global.Microsoft.VisualBasic.Compatibility.VB6
    Public Class LabelArray
        Inherits System.ComponentModel.Component
        Implements System.ComponentModel.ISupportInitialize

        Private mLabels As New System.Collections.Generic.Dictionary(Of Short, System.Windows.Forms.Label)

        Public Sub New(ByVal Container As System.ComponentModel.IContainer)
            Container.Add(Me)
        End Sub

        Public Sub SetIndex(ByVal o As System.Windows.Forms.Label, ByVal Index As Short)
            mLabels(Index) = o
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace
