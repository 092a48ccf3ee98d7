Imports System
Imports System.IO.Ports
Imports System.IO
Imports System.Threading
Imports System.Data
Imports System.Data.SqlClient
Imports System.Media.SoundPlayer

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure MyBase.Dispose still runs even if components.Dispose throws.
        Try
            ' Only dispose the component list when called with disposing True; from a finalizer
            ' other managed objects may already be collected.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' SerialPort raises DataReceived on a worker thread, so a handler must marshal back to the UI
    ''' thread before touching controls.
    ''' </summary>
    Friend WithEvents SerialPort1 As System.IO.Ports.SerialPort
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView

    'Declare some common variable
    Private comResultArray() As String                                                  ' string array
    ''' <summary>
    ''' VB array bounds are inclusive: (102) gives indices 0 to 102, so 103 entries.
    ''' </summary>
    Private strWriterP(102) As String                                                 'Writer PLU For XML file generate
    Private strWriterR(102) As String                                                     'Writer Recipe For XML file generate
    Private strWriterMaxIndex As Integer                                            'Get the xml file Indexrow number save as a temp variable
    Private ReceivedData As String                                                      ' String for COM Port comunication
    Private treatStatus As Integer                                  'COM Port receive status temp
    ''' <summary>
    ''' No As clause, so this field is typed Object and holds a boxed Integer; arithmetic and
    ''' comparisons on it are late-bound.
    ''' </summary>
    Private portListCount = 0
    Private pluOrReceipeStatus As Integer
    Private settingLanguage As Integer          'markierung for setting language
    Private timerStatus = 0            'the Timer is running
    Private portNumberCheck As Integer        'check the port controller
    Private portNameCheck As String 'controller checked port number
    ''' <summary>
    ''' (200) gives 201 slots, indices 0 to 200, per port list.
    ''' </summary>
    Private PortNameList1(200) As String    'Scales portList
    Private PortNameList2(200) As String    'Regler portList
    Private portNameSave As String          'string for port name
    Private portIndex As Integer            'Port nummer save
    Private GetPort As String               'Get the scale portname
    Private SavePort As String              'Save the scales portname
    Private choosePort As Integer           'Port choose
    Private choosePortA = False            'COM Port choose status
    Private newcheck As Integer
    Private countR As Integer           'variable for count the recipe number
    Private currentLangSetting As String
    ''' <summary>
    ''' Created at field initialisation, before the constructor body, so the table already exists
    ''' when InitializeComponent runs.
    ''' </summary>
    Private dataGridTab1 As New DataTable  'Data Grid
    Private folder As String                'Flader for csv file
    Private dontShow As Boolean             'for csv file init with data or without
    Private pufferFile As String            'import csv file path
    Private lastFile As String              'load the csv file name
    Private saveCsvStatus = False           ' csv file save status
    Private lastsaveCsvStatus = False       'last csv file save status
    Private pufferRow As Integer            'datagridview temp rowsnumber
    Private puffercolumn As Integer         'datagridview temp columnumber
    Private faultStatus As Boolean          'error status
    Private noZeroFill As Boolean           'no zero ausfüllen
    ''' <summary>
    ''' No As clause and no initializer, so these four fields are Object and start as Nothing until
    ''' first assigned.
    ''' </summary>
    Private LastcheckRow                    'last check row status
    Private Lastcheckcolumn                 'last check column status
    Private blinkRow                         'blink cell row status
    Private blinkColumn                     'blink cell column status
    Private allowStatus = True      'allow status for data check
    Private allowEditMode As Boolean    'allow data edit
    ''' <summary>
    ''' Two inclusive bounds: (21, 14) gives 22 rows by 15 columns.
    ''' </summary>
    Private deleteDataArrayRec(21, 14) As String        'delete data recipe
    ''' <summary>
    ''' (102, 8) gives 103 rows by 9 columns, the same row range as strWriterP and strWriterR.
    ''' </summary>
    Private deleteDataArrayPlu(102, 8) As String        ' delete data plu
    Private unitsConvert As Integer     'kg or lb convert
    Private unitsConvertPuffer As Integer   'kg or lb convert puffer
    Private kgOrlb As Integer       'change KG or LB choose function
    Private kgOrlbPuffer As Integer     ' kg or LB choose function temp
    Private connectionTestStatus As Boolean     'connection test status
    Private letAllowStatus As Boolean       'let allow status
    Private generalSendStatus As Boolean    'general send status
    Private strWriterLength As String       'xml file writer length
    Private strWriterLengthPuffer = 0       'xml file writer length puffer
    Private strWriterPPuffer(102) As String     'xml file plu writer temp
    Private strWriterRPuffer(102) As String     'xml file recipe writer temp
    Private countArray As Integer           'count number
    Private secondStep = 0                  'second step status
    Private fileTrueOrFalse As Boolean      'file chek files
    Private strFile1 As String
    Private strFile2 As String
    Private fileSize1 As Double     'file size 1 file
    Private fileSize2 As Double     'file size 2 file
    Private allowHeader As Boolean      'csv file header
    Private filename As String
    Private CheckedListOnOff As Boolean     'for checklistView Status
    Private manualsearch As Boolean     'manuell search Status
    Private allowTest As Boolean        'allow test Status
    Private deleteStatus As Boolean      'delete Status
    Private plu As Boolean              'plu set choose
    Private recipe As Boolean           'recipe set choose
    Private followStatus As Boolean     'follow read status
    Private SaveYesNo As Boolean        'save yes or no
    Private writeandDelete As Integer  'write and delete
    ''' <summary>
    ''' ASCII control code 06 hex, ACK, the positive reply byte.
    ''' </summary>
    Const ack As Integer = &H6          ' ACK
    ''' <summary>
    ''' ASCII control code 15 hex, NAK, the negative reply byte.
    ''' </summary>
    Const nack As Integer = &H15        ' NACK
    Private Const sfidPERSONAL = 5      'for PLU

    ''' <summary>
    ''' All WithEvents controls are Nothing until InitializeComponent runs, so any setup that uses
    ''' them must come after this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub
End Class
