Option Strict On
Option Explicit On 

Imports System


Public Class Form3

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub Form3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    ''' <summary>
    ''' Runs on every visibility change, so showing the popup starts its countdown.
    ''' </summary>
    Private Sub Form3_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' Disabling first keeps the tick from firing again while the form is hidden and disposed.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Timer1.Enabled = False
        Hide()
        Dispose()
    End Sub

    ''' <summary>
    ''' The title mirrors the label, and each new text brings the popup back on top.
    ''' </summary>
    Private Sub labelPhone_Change(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles labelPhone.TextChanged
        Me.Text = labelPhone.Text
        Me.TopMost = True
    End Sub

End Class
