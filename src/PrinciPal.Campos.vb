' Holds the form's shared state (string buffers, file objects, an SQLite connection, command and
' adapter, and a dataset) plus the constructor and an empty handler for when the background worker
' is disposed.
Imports System.Data.OleDb
Imports System.IO
Imports System.Security.Cryptography
Imports System.Threading
Imports System.Data.SQLite
Imports MySql.Data.MySqlClient
Imports System.ComponentModel

Partial Public Class PrinciPal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Upper bound 2 gives three elements, indexes 0 through 2.
    ''' </summary>
    Dim FolderYear(2) As String
    Dim BeginTraspaso As Boolean = False
    ''' <summary>
    ''' Bounds 20 and 10 give a 21 by 11 grid of strings, each Nothing until assigned.
    ''' </summary>
    Dim _vatTable(20, 10) As String
    Dim ADaptador As New SQLiteDataAdapter

    Dim FolderEmp As String = ""
    Dim elUser As String = "sync_tablet_user" ' Login
    Dim elPass As String = "<PASSWORD>" ' Password
    Dim TiemposT As String = ""
    Dim DiasToSinC As String = ""
    Dim PvpToSend As String = ""
    Dim TiemposToSinC As String = ""
    Dim TiposTiemposToSinc As String = ""
    Dim DHoraToSinc As String = ""
    Dim HHoraToSinC As String = ""
    Dim EmpTolDroid As New Collection
    Dim FiltrostoSend As String = ""
    Dim ModulosToSend As String = ""
    Dim data As New DataSet    ' We'll fill this with data from an SQLite file
    Dim ArtiC As New NSNFileControL.NSFile
    Dim ApunT As New NSNFileControL.NSFile
    Dim _customerFile As New NSNFileControL.NSFile
    Dim _stockFile As New NSNFileControL.NSFile
    Dim _articlePriceFile As New NSNFileControL.NSFile
    Dim _debtorFile As New NSNFileControL.NSFile
    Dim _articleOfferFile As New NSNFileControL.NSFile
    Dim _customerOfferFile As New NSNFileControL.NSFile
    Dim _customerDetailFile As New NSNFileControL.NSFile
    Dim _invoiceFile As New NSNFileControL.NSFile
    Dim PpagV As New NSNFileControL.NSFile
    Dim ApuntOld As New NSNFileControL.NSFile
    Dim CBarrA As New NSNFileControL.NSFile

    Dim CommandStringQLite As String = ""
    ''' <summary>
    ''' Created unopened with no connection string, so one must be set before any command runs.
    ''' </summary>
    Dim cnSQL As New SQLiteConnection
    Dim FLite As New SQLiteCommand
    Dim fechahistoricoparatraspasar As String = ""
    Dim NombreFtpZalterio As String = ""
    Dim ComunSQL As String = "01"

    ''' <summary>
    ''' InitializeComponent builds the designer controls, including BackgroundWorker1, before the
    ''' form is used.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Runs through Handles when BackgroundWorker1 is disposed and does nothing.
    ''' </summary>
    Private Sub BackgroundWorker1_Disposed(sender As Object, e As EventArgs) Handles BackgroundWorker1.Disposed

    End Sub

End Class
