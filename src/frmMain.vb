Imports System.Math
Imports Microsoft.ClearScript
Imports Microsoft.ClearScript.JavaScript
Imports Microsoft.ClearScript.Windows
Imports TDxInput
Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "local variables"

    ''' <summary>
    ''' These are plain Boolean flags, not counters. If two callers nest a set/clear pair, the inner
    ''' clear lifts the inhibit while the outer caller still expects it to hold. Both start as
    ''' False, so display updates and textbox changes are allowed from construction on.
    ''' </summary>
    Private UpdateInhibit As Boolean    'true to inhibit updating the text display
    Private ChangeInhibit As Boolean    'true to inhibit changing the content of any textbox
    ''' <summary>
    ''' This starts at 0, not -1, so before the layer combobox is first used it names the first item
    ''' rather than "no selection".
    ''' </summary>
    Private LastSelectedIndex As Integer 'the last entity index that Select By Index or Select Next picked
#End Region

#Region "public variables"
#End Region

#Region "private structures and classes"
    ''' <summary>
    ''' CallBackParameter is a String, so any argument for the pending action has to travel as text
    ''' and be parsed by whatever code carries out the action.
    ''' </summary>
    Private CallBackAction As CallbackActionType
#End Region

    Dim Keyboard As TDxInput.Keyboard
    Dim Device As TDxInput.Device
    ''' <summary>
    ''' This is the designer container for nonvisual components; disposing the container disposes
    ''' everything added to it.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
End Class
