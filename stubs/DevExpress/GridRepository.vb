' Stand-in for DevExpress.XtraEditors.Repository: the RepositoryItem* editor settings that grid columns use (ColumnEdit) and a grid's collection of them.
Namespace DevExpress.XtraEditors.Repository
    Public Class RepositoryItem
        Inherits Component
        Implements ISupportInitialize

        Public Property Name As String = String.Empty
        Public Property Tag As Object
        Public Property [ReadOnly] As Boolean
        Public Property AllowFocused As Boolean = True
        Public Property NullText As String = String.Empty
        Public Property BorderStyle As DevExpress.XtraEditors.Controls.BorderStyles
        Public Property EditValueChangedFiringMode As DevExpress.XtraEditors.Controls.EditValueChangedFiringMode
        ''' <summary>
        ''' EditValueChangedFiringMode and EditValueChangedDelay are only stored in this stub; in
        ''' DevExpress the Buffered mode delays EditValueChanged by the given delay.
        ''' </summary>
        Public Property EditValueChangedDelay As Integer = 0
        Public ReadOnly Property Appearance As New DevExpress.Utils.AppearanceObject

        Public Event EditValueChanged As EventHandler

        Public Overridable ReadOnly Property EditorTypeName As String
            Get
                Return "BaseEdit"
            End Get
        End Property

        ''' <summary>Lets the owning editor report a changed value to the item's handlers.</summary>
        Public Sub RaiseEditValueChanged(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent EditValueChanged(sender, e)
        End Sub

        Public Overridable Function CreateViewInfo() As DevExpress.XtraEditors.ViewInfo.BaseEditViewInfo
            Return New DevExpress.XtraEditors.ViewInfo.BaseEditViewInfo(Me)
        End Function

        Public Overridable Function CreatePainter() As DevExpress.Utils.Drawing.BaseEditPainter
            Return New DevExpress.Utils.Drawing.BaseEditPainter
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class RepositoryItemTextEdit
        Inherits RepositoryItem
        Public Property MaxLength As Integer
        Public Property CharacterCasing As CharacterCasing = CharacterCasing.Normal

        Public Overrides ReadOnly Property EditorTypeName As String
            Get
                Return "TextEdit"
            End Get
        End Property
    End Class

    Public Class RepositoryItemButtonEdit
        Inherits RepositoryItemTextEdit

        Public ReadOnly Property Buttons As New DevExpress.XtraEditors.Controls.EditorButtonCollection From {New DevExpress.XtraEditors.Controls.EditorButton}
        Public Event ButtonClick As DevExpress.XtraEditors.Controls.ButtonPressedEventHandler
        Public Event ButtonPressed As DevExpress.XtraEditors.Controls.ButtonPressedEventHandler

        ''' <summary>
        ''' Fires ButtonPressed and ButtonClick together, one after the other; in DevExpress
        ''' ButtonPressed fires when the button goes down and ButtonClick after it is released.
        ''' </summary>
        Public Sub RaiseButtonClick(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs)
            RaiseEvent ButtonPressed(sender, e)
            RaiseEvent ButtonClick(sender, e)
        End Sub

        Public Overrides ReadOnly Property EditorTypeName As String
            Get
                Return "ButtonEdit"
            End Get
        End Property
    End Class

    Public Class RepositoryItemCheckEdit
        Inherits RepositoryItem
        Public Property Caption As String = String.Empty
        Public Property ValueChecked As Object = True
        Public Property ValueUnchecked As Object = False

        Public Overrides ReadOnly Property EditorTypeName As String
            Get
                Return "CheckEdit"
            End Get
        End Property

        Public Overrides Function CreateViewInfo() As DevExpress.XtraEditors.ViewInfo.BaseEditViewInfo
            Return New DevExpress.XtraEditors.ViewInfo.CheckEditViewInfo(Me)
        End Function

        Public Overrides Function CreatePainter() As DevExpress.Utils.Drawing.BaseEditPainter
            Return New DevExpress.Utils.Drawing.CheckEditPainter
        End Function
    End Class

    ''' <summary>A grid's editors; Add(name) makes the item for an editor name such as "CheckEdit".</summary>
    Public Class RepositoryItemCollection
        Inherits System.Collections.ObjectModel.Collection(Of RepositoryItem)

        Public Overloads Function Add(ByVal editorName As String) As RepositoryItem
            Dim r As RepositoryItem
            Select Case editorName
                Case "CheckEdit" : r = New RepositoryItemCheckEdit
                Case "ButtonEdit" : r = New RepositoryItemButtonEdit
                Case "TextEdit" : r = New RepositoryItemTextEdit
                ' Only these three editor names are known here, and any other throws
                ' ArgumentException, while DevExpress accepts the names of all its registered
                ' editors.
                Case Else : Throw New ArgumentException("Unknown editor " & editorName)
            End Select
            MyBase.Add(r)
            Return r
        End Function

        Public Sub AddRange(ByVal items() As RepositoryItem)
            For Each i As RepositoryItem In items
                MyBase.Add(i)
            Next
        End Sub
    End Class
End Namespace
