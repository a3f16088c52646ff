''' <summary>
''' This class supplies an easy way to write a log into a xml file
''' </summary>
''' <remarks></remarks>
Public Class csLog
    Private DSoptions As Data.DataSet
    Private mConfigFileName As String
    Private mConsole As TextBox
    Private mLog As csLog

    ''' <summary>
    ''' The filename that will be used for this log
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ConfigFileName() As String
        Get
            Return Me.mConfigFileName
        End Get
    End Property

    ''' <summary>
    ''' Initializes the class
    ''' </summary>
    ''' <param name="LogFile">Path and filename for the logfile</param>
    ''' <remarks></remarks>
    Public Sub Initialize(ByVal LogFile As String, ByRef txtConsole As TextBox, ByRef ndLog As csLog)
        Me.mConsole = txtConsole
        Me.mLog = ndLog

        ' Month and day are not zero-padded, so file names do not sort by date.
        Dim strDate As String = Now.Year & "_" & Now.Month & "_" & Now.Day
        Dim strFileName As String = LogFile.Split("\")(LogFile.Split("\").Length - 1)
        ' The date goes in front of the file name and the folder is kept, e.g. C:\logs\run.xml on
        ' 5 March becomes C:\logs\<year>_3_5_run.xml. A name with no backslash gets only the
        ' prefix.
        LogFile = Left(LogFile, Len(LogFile) - Len(strFileName)) & strDate & "_" & strFileName
        Me.mConfigFileName = LogFile

        Me.DSoptions = New Data.DataSet("LogFile")
        ' An existing file from the same day is reloaded, so runs append to it; its schema comes
        ' from the XML itself.
        If System.IO.File.Exists(LogFile) Then
            Me.DSoptions.ReadXml(LogFile)
        Else
            Me.DSoptions.Clear()
            Dim DTLogValues As New Data.DataTable("LogValues")
            DTLogValues.Columns.Add("TimeStamp", System.Type.GetType("System.String"))
            DTLogValues.Columns.Add("Event", System.Type.GetType("System.String"))
            DTLogValues.Columns.Add("Message", System.Type.GetType("System.String"))
            ' Attribute mapping writes each entry as one LogValues element with three attributes.
            DTLogValues.Columns("TimeStamp").ColumnMapping = Data.MappingType.Attribute
            DTLogValues.Columns("Event").ColumnMapping = Data.MappingType.Attribute
            DTLogValues.Columns("Message").ColumnMapping = Data.MappingType.Attribute
            Me.DSoptions.Tables.Add(DTLogValues)
        End If
    End Sub

    ''' <summary>
    ''' Stores the logfile to the same file again
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Store()
        Me.Store(mConfigFileName)
    End Sub

    ''' <summary>
    ''' Stores the logfile to the given file
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Store(ByVal ConfigFile As String)
        Try
            ' Later calls to Store() without a path write to this file.
            Me.mConfigFileName = ConfigFile
            Me.DSoptions.WriteXml(ConfigFile)
        Catch ex As Exception
            MsgBox("Error writing Logfile: " & ex.Message, MsgBoxStyle.Critical, mdlFunctions.msgtitle)
        End Try

    End Sub

    ''' <summary>
    ''' Saves the logentry to the datatable
    ''' </summary>
    ''' <param name="sTimeStamp">The timestamp when logging</param>
    ''' <param name="sEvent">The logged event</param>
    ''' <param name="sMessage">The logged message</param>
    ''' <remarks></remarks>
    Public Sub Log(ByVal sTimeStamp As String, ByVal sEvent As String, ByVal sMessage As String, Optional ByVal LogLevel As String = "Full")
        Try
            ' This reads as (LogLevel = "None") = False, so any level other than exactly "None" is
            ' stored.
            If LogLevel = "None" = False Then
                Dim DR As Data.DataRow
                DR = Me.DSoptions.Tables("LogValues").NewRow()
                DR("TimeStamp") = sTimeStamp
                DR("Event") = sEvent
                DR("Message") = sMessage
                Me.DSoptions.Tables("LogValues").Rows.Add(DR)
                ' The whole data set is rewritten on every entry, so each write grows with the
                ' day's log.
                Me.Store()
            End If
            'here is a slight problem:
            'if TextBox is disposed from another "ThreadProc"(i guess)
            'Exception will be raised of type "Cross-thread operation not valid"
            Try
                ' The console is written even when LogLevel is "None".
                Me.mConsole.AppendText(sTimeStamp & ": " & sEvent & ": " & sMessage & vbCrLf)
            Catch ex As Exception
                'be silent
            End Try
            'writes the entry in another logfile
            Try
                ' Entries are forwarded to the second log with the same level; if ndLog is
                ' Nothing, the error is swallowed.
                Me.mLog.Log(sTimeStamp, sEvent, sMessage, LogLevel)
            Catch ex As Exception
                'be silent
            End Try
        Catch ex As Exception
            'be silent
        End Try
    End Sub
End Class
