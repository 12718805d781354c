' A small dialog titled with the product name and the localized Tagesbericht text, sized 350 by
' 130, which its OK button closes with DialogResult.OK. SetMyParent must be assigned before the
' form loads, because Load reads the language table and the Vista flag through MyParent.
Option Strict Off
Option Explicit On

Imports System.Drawing
Friend Class frmDatum
#Region "Variables"

    Private MyParent As frmUVIS = Nothing

#End Region

#Region "Class Specific Functions"

    Public Overloads Sub Dispose()
        Try
            ' Disposes managed resources and then suppresses finalization; any exception raised
            ' here is silently swallowed.
            Call Dispose(True)
            GC.SuppressFinalize(Me)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub CleanUp()
        Try
            MyParent = Nothing
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Form Events"

    Private Sub frmDatum_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "MN  QUARIRIA® UV/VIS - " & MyParent._lang.GetLangVal("frmUVIS", "Tagesbericht")
        Me.Width = 350
        Me.Height = 130
        If Not MyParent.Runs_On_Vista Then
            ' Non-Vista systems get 12 extra pixels, for a final height of 142.
            Me.Height = Me.Height + 12
        End If
    End Sub

#End Region

#Region "Class Properties"

    Friend Property SetMyParent() As frmUVIS
        Get
            Return MyParent
        End Get
        Set(ByVal value As frmUVIS)
            MyParent = value
        End Set
    End Property

#End Region

#Region "Form Buttons"

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

#End Region

End Class
