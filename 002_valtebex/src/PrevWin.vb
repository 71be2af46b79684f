' Declares part of a designer-generated form: the constructor builds its controls through
' InitializeComponent, and Dispose releases the components container before the base form cleans
' up, while the fields hold flags, mouse and box coordinates and a control reference.
Imports System.Windows.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class PrevWin
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Private mbolLoadFlg As Boolean
    Private mintSBarWidth As Integer

    Private MBFlg As Boolean                    '移動ボックス（オプション）フラグ
    Private CPointX As Single       '移動ボックス座標チェック
    Private CPointY As Single
    Private CMPointX As Single
    Private CMPointY As Single

    Private mbolClickFlg As Boolean
    Private mintMPX As Integer                  'マウス座標Ｘ
    Private mintMPY As Integer                  'マウス座標Ｙ
    Private mbolMDFlg As Boolean                'インスタンス作成フラグ

    ''' <summary>
    ''' Typed as Object so it can hold any of the listed control kinds, so its members must be
    ''' reached by a cast or late binding.
    ''' </summary>
    Private AControl As Object                  'PictureBox,Label,PBox
    Private mpointPBox As Point
    Private msizePBox As Size
    Private mbolAddBoxFlg As Boolean            'BOX作成フラグ

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The check skips the call when components is Nothing, and skips it when disposing is
            ' False, where managed objects must not be touched.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Placed in Finally so the base form is always disposed, even if releasing components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
