Imports Extensibility
Imports Microsoft.Office
Imports Microsoft.Office.Core
Imports System.Threading
Imports Microsoft.Office.Interop
Imports System.Resources
Imports Microsoft.Win32
Imports System.Drawing
Imports CyroNex.GeneralSupportFunctions

#Region "Read me for Add-in installation and setup information."
' When run, the Add-in wizard prepared the registry for the Add-in.
' At a later time, if the Add-in becomes unavailable for reasons such as:
'   1) You moved this project to a computer other than which is was originally created on.
'   2) You chose 'Yes' when presented with a message asking if you wish to remove the Add-in.
'   3) Registry corruption.
' you will need to re-register the Add-in by building the {AddInNamePlus} setup project 
' by right clicking the project in the Solution Explorer, then choosing install.
#End Region

''' <summary>
'''   The object for implementing an Add-in.
''' </summary>
''' <seealso class='IDTExtensibility2' />
Public Class Connect
    Implements IDTExtensibility2
    Implements IRibbonExtensibility

    ''' <summary>
    '''      Implements the constructor for the Add-in object.
    '''      Place your initialization code within this method.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    '''      Implements OnAddInsUpdate method of the IDTExtensibility2 interface.
    '''      Receives notification when the collection of Add-ins has changed.
    ''' </summary>
    ''' <param term='custom'>Array of parameters that are host application specific.</param>
    ''' <seealso class='IDTExtensibility2' />
    Public Sub OnAddInsUpdate(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnAddInsUpdate
        ' Event hooks are installed here. On command bar hosts the buttons are also refreshed
        ' and events turned on here, because RibbonOnLoad never runs there.
        Try
            AddExcelEventsHandler()
            'If  ExcelVersion < 12 then the host is using CommandBar otherwise the Add-In will be loaded by as a tab not as commandbar
            If ExcelVersion < 12 And ExcelVersion > 0 Then
                UpdateAddInButtonsEnable(False, False) 'Is it important for screen edge scroll bar, please check RibbonOnLoad
                AddInExcelEvents.SetEnableExcelEventHandlerValue(True)
            End If
        Catch ex As Exception
            ExceptionHandler.HandleException(ex, Nothing)
        End Try
    End Sub

    ''' <summary>
    '''      Implements OnBeginShutdown method of the IDTExtensibility2 interface.
    '''      Receives notification that the host application is being unloaded.
    ''' </summary>
    ''' <param term='custom'>Array of parameters that are host application specific.</param>
    ''' <seealso class='IDTExtensibility2' />
    Public Sub OnBeginShutdown(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnBeginShutdown
    End Sub

    ''' <summary>
    '''      Implements OnConnection method of the IDTExtensibility2 interface.
    '''      Receives notification that the Add-in is being loaded.
    ''' </summary>
    ''' <param term='application'>Root object of the host application.</param>
    ''' <param term='connectMode'>Describes how the Add-in is being loaded.</param>
    ''' <param term='addInInst'>Object representing this Add-in.</param>
    ''' <seealso class='IDTExtensibility2' />
    Public Sub OnConnection(ByVal Application As Object, ByVal ConnectMode As Extensibility.ext_ConnectMode, ByVal AddInInst As Object, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnConnection
        Try
            OriginalCultureInfo = Thread.CurrentThread.CurrentCulture
            ExcelApplication = CType(Application, Microsoft.Office.Interop.Excel.Application)
            ' Cleared so that command bar hosts never see a ribbon handle. RibbonOnLoad sets
            ' it on ribbon hosts.
            ExcelRibbon = Nothing
            ' A result of 0 fails the ">0" test below, so no toolbar is built.
            ExcelVersion = GetExcelVersion()

            'If  ExcelVersion < 12 then the host is using CommandBar, In 2007 (version 12 and above) we will use Tab
            If ExcelVersion < 12 And ExcelVersion > 0 Then
                AddDalrefenCommandBar()
            End If
            ' Must run here because Excel asks for GetCustomUI after OnConnection, and
            ' GetCustomUI needs XMLMarkUpFilePath already loaded.
            GetRegistryDataToVar()
        Catch ex As Exception
            ExceptionHandler.HandleException(ex, Nothing)
        End Try
    End Sub

    ''' <summary>
    '''     Implements OnDisconnection method of the IDTExtensibility2 interface.
    '''     Receives notification that the Add-in is being unloaded.
    ''' </summary>
    ''' <param term='disconnectMode'>Describes how the Add-in is being unloaded.</param>
    ''' <param term='custom'>Array of parameters that are host application specific.</param>
    ''' <seealso class='IDTExtensibility2' />
    Public Sub OnDisconnection(ByVal RemoveMode As Extensibility.ext_DisconnectMode, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnDisconnection
        Try
            'If  ExcelVersion < 12 then the host is using CommandBar, In 2007 (version 12 and above) we will use Tab
            If ExcelVersion < 12 And ExcelVersion > 0 Then
                RemoveDalrefenCommandBar()
            End If
        Catch ex As Exception
            ExceptionHandler.HandleException(ex, Nothing)
        End Try
    End Sub

    ''' <summary>
    '''      Implements OnStartupComplete method of the IDTExtensibility2 interface.
    '''      Receives notification that the host application has completed loading.
    ''' </summary>
    ''' <param term='custom'>Array of parameters that are host application specific.</param>
    ''' <seealso class='IDTExtensibility2' />
    Public Sub OnStartupComplete(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnStartupComplete
    End Sub

    ''' <summary>
    ''' Returns Nothing when the path is unset, the file is missing or reading fails. In those
    ''' cases no ribbon markup is supplied.
    ''' </summary>
    Public Function GetCustomUI(ByVal ribbonID As String) As String Implements IRibbonExtensibility.GetCustomUI
        Dim stream As System.IO.StreamReader
        GetCustomUI = Nothing
        Try
            ' In Visual Basic a Nothing string equals "", so both an unset and an empty path
            ' skip the read.
            If XMLMarkUpFilePath <> Nothing Then
                If System.IO.File.Exists(XMLMarkUpFilePath) Then
                    stream = New System.IO.StreamReader(XMLMarkUpFilePath)
                    GetCustomUI = stream.ReadToEnd
                    stream.Close()
                End If
            End If
        Catch ex As Exception
            ExceptionHandler.HandleException(ex, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Excel calls this through the onLoad attribute of the markup. Until then the event
    ''' handlers ignore events on ribbon hosts.
    ''' </summary>
    Public Sub RibbonOnLoad(ByRef CurrentRibbon As Core.IRibbonUI)
        ExcelRibbon = CurrentRibbon
        UpdateAddInButtonsEnable(False, False) 'Is it important for screen edge sroll bar
        AddInExcelEvents.SetEnableExcelEventHandlerValue(True)
    End Sub

    ''' <summary>
    ''' The ribbon control Id becomes the command name, so Ids in the markup must equal the case
    ''' strings in AddInButtonClicked.
    ''' </summary>
    Public Sub TabEventsHandler(ByRef control As Core.IRibbonControl)
        AddInButtonClicked(control.Id)
    End Sub

    ''' <summary>
    ''' Excel calls this for each control whenever the ribbon is refreshed. Any nonzero masked
    ''' bit gives True, so ButtonsEnableFalg = 8 enables only toUCDBButton among the listed Ids.
    ''' Unlisted Ids are always enabled.
    ''' </summary>
    Public Function GetTabItemEnabled(ByRef control As Core.IRibbonControl) As Boolean
        Select Case control.Id
            Case "NewTPButton"
                GetTabItemEnabled = CType(ButtonsEnableFalg And ButtonEnableMask.NewTPButton, Boolean)
            Case "FromTPUCDBButton"
                GetTabItemEnabled = CType(ButtonsEnableFalg And ButtonEnableMask.FromTPUCDBButton, Boolean)
            Case "toXMLButton"
                GetTabItemEnabled = CType(ButtonsEnableFalg And ButtonEnableMask.toXMLButton, Boolean)
            Case "toUCDBButton"
                GetTabItemEnabled = CType(ButtonsEnableFalg And ButtonEnableMask.toUCDBButton, Boolean)
            Case "AnnotateButton"
                GetTabItemEnabled = CType(ButtonsEnableFalg And ButtonEnableMask.AnnotateButton, Boolean)
            Case "RemoveButton"
                GetTabItemEnabled = CType(ButtonsEnableFalg And ButtonEnableMask.RemoveButton, Boolean)
            Case "CreateLinkButton"
                GetTabItemEnabled = CType(ButtonsEnableFalg And ButtonEnableMask.CreateLinkButton, Boolean)
            Case "RemoveLinkButton"
                GetTabItemEnabled = CType(ButtonsEnableFalg And ButtonEnableMask.RemoveLinkButton, Boolean)
            Case "ValidateButton"
                GetTabItemEnabled = CType(ButtonsEnableFalg And ButtonEnableMask.ValidateButton, Boolean)
            Case "HelpButton"
                GetTabItemEnabled = CType(ButtonsEnableFalg And ButtonEnableMask.HelpButton, Boolean)
            Case "SettingsButton"
                GetTabItemEnabled = CType(ButtonsEnableFalg And ButtonEnableMask.SettingsButton, Boolean)
            Case "InsertSectionButton"
                GetTabItemEnabled = CType(ButtonsEnableFalg And ButtonEnableMask.InsertSectionButton, Boolean)
            Case "InsertSubSectionButton"
                GetTabItemEnabled = CType(ButtonsEnableFalg And ButtonEnableMask.InsertSubSectionButton, Boolean)
            Case "DeleteSectionButton"
                GetTabItemEnabled = CType(ButtonsEnableFalg And ButtonEnableMask.DeleteSectionButton, Boolean)
            Case "SectionUpButton"
                GetTabItemEnabled = CType(ButtonsEnableFalg And ButtonEnableMask.SectionUpButton, Boolean)
            Case "SectionDownButton"
                GetTabItemEnabled = CType(ButtonsEnableFalg And ButtonEnableMask.SectionDownButton, Boolean)
            Case "InsertUserColumnButton"
                GetTabItemEnabled = CType(ButtonsEnableFalg And ButtonEnableMask.InsertUserColumnButton, Boolean)
            Case "DeleteUserColumnButton"
                GetTabItemEnabled = CType(ButtonsEnableFalg And ButtonEnableMask.DeleteUserColumnButton, Boolean)
            Case "AddTabButton"
                GetTabItemEnabled = CType(ButtonsEnableFalg And ButtonEnableMask.AddTabButton, Boolean)
            Case "AddLinkButton"
                GetTabItemEnabled = CType(ButtonsEnableFalg And ButtonEnableMask.AddLinkButton, Boolean)
            Case "FormatTestplanButton"
                GetTabItemEnabled = CType(ButtonsEnableFalg And ButtonEnableMask.FormatTestplanButton, Boolean)
            Case Else
                GetTabItemEnabled = True
        End Select
    End Function

    ''' <summary>
    ''' Only DalrefenVMMenu gets an image, and other Ids return Nothing. The Bitmap constructor
    ''' throws if DalrefenQImagePath is Nothing or the file is missing.
    ''' </summary>
    Function GetTabItemImage(ByVal control As Core.IRibbonControl) As Bitmap
        Select Case control.Id
            Case "DalrefenVMMenu"
                GetTabItemImage = New Bitmap(DalrefenQImagePath)
        End Select
    End Function

End Class
