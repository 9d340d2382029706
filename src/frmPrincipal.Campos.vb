' Declares the main form's controls and Shared state; Shared fields exist once per application, so
' every form instance shares the same table, settings and check flags.
Option Explicit On

Imports System.Drawing.Imaging
Imports Microsoft.Win32
Imports System.Xml.Serialization

Partial Public Class frmPrincipal
    Inherits System.Windows.Forms.Form
    Implements Observer      ' Implementamos el interface

    Private WithEvents AEModeCmb As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' WithEvents lets Handles clauses bind event handlers to this picture box.
    ''' </summary>
    Private WithEvents BarraProgreso As PictureBox

    Public Shared m_cmbTbl As New Hashtable
    Public Shared cfg As New Registro
    Public Shared Lic As New Licencia
    'Para las verificaciones una sola vez
    Public Shared retProgramaHelicon As Boolean = False, retProgramaCombineZP As Boolean = False, retProgramaZerene As Boolean = False


End Class
