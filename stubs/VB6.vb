' Stand-in for Microsoft.VisualBasic.Compatibility.VB6, the VB6 upgrade library, which is not to be
' had here: Format with VB6 rules and the control arrays of the upgraded form. Only the members
' LohnEx calls are here.
Option Strict Off
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Windows.Forms

Namespace Microsoft.VisualBasic.Compatibility.VB6

    Public Module Support
        ''' <summary>
        ''' VB6 Format: Null gives "", an empty style gives the value as text as it is, and with a style
        ''' text that reads as a number or a date is formatted as one.
        ''' </summary>
        Public Function Format(ByVal Expression As Object, Optional ByVal Style As String = "") As String
            If Expression Is Nothing OrElse IsDBNull(Expression) Then Return ""
            If Style = "" Then Return CStr(Expression)
            If TypeOf Expression Is String Then
                If IsNumeric(Expression) Then
                    Expression = CDbl(Expression)
                ElseIf IsDate(Expression) Then
                    Expression = CDate(Expression)
                End If
            End If
            Return Strings.Format(Expression, Style)
        End Function
    End Module

    ''' <summary>Menu items sharing one Click handler, told apart by their index.</summary>
    Public Class ToolStripMenuItemArray
        Inherits Component
        Implements ISupportInitialize

        Private ReadOnly indices As New Dictionary(Of ToolStripMenuItem, Short)

        Public Event Click As EventHandler

        Public Sub New(ByVal Container As IContainer)
            Container.Add(Me)
        End Sub

        Public Sub SetIndex(ByVal Item As ToolStripMenuItem, ByVal Index As Short)
            indices(Item) = Index
            AddHandler Item.Click, Sub(sender, e) RaiseEvent Click(sender, e)
        End Sub

        Public Function GetIndex(ByVal Item As ToolStripMenuItem) As Short
            Return indices(Item)
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>Tab controls reached by their index, as SSTab1(1).</summary>
    Public Class TabControlArray
        Inherits Component
        Implements ISupportInitialize

        Private ReadOnly controls As New Dictionary(Of Short, TabControl)

        Public Sub New(ByVal Container As IContainer)
            Container.Add(Me)
        End Sub

        Public Sub SetIndex(ByVal Control As TabControl, ByVal Index As Short)
            controls(Index) = Control
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Short) As TabControl
            Get
                Return controls(Index)
            End Get
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
