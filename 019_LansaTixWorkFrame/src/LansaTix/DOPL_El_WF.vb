' Declares the nested helper types of DOPL and the lookup of the text box inside a ComboBox
' template. OpenedInputFile and OpenedOutputFile are nodes of the two singly linked lists whose
' heads are shared DOPL fields; the open routines push them and the close routines unlink them.
' HashWrapper and ListWrapper expose a Hashtable and an ArrayList through a few methods, and
' MouseCursor carries a WPF Cursor that SetCursor assigns to a window.
Option Strict On

Imports LansaTix.WorkFrame
Imports System
Imports System.Security
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media


Namespace Global.LansaTix
    Partial Class DOPL

        Friend Shared Sub SetCursor(ByVal targetWindow As Window, ByVal mouseCursor As DOPL.MouseCursor)

            targetWindow.Cursor = mouseCursor.GetCursor()

        End Sub

        ''' <summary>
        ''' Walks the applied ComboBox template: the combo must have exactly one visual child, that
        ''' child must be a Grid with at least three children, and the third (index 2) must be the
        ''' TextBox. Each mismatch throws its own code, from 25610 to 25640. Before the template is
        ''' applied, the combo has no visual children, so 25610 is thrown.
        ''' </summary>
        Friend Shared Function GetTextBoxInComboBox(ByVal argp_combo As ComboBox) As TextBox

            Dim childCount As Integer = VisualTreeHelper.GetChildrenCount(argp_combo)

            If childCount <> 1 Then
                Throw New WorkFrame.WorkFrameException("25610,GetTextBoxInComboBox")
            End If

            Dim rootChild As DependencyObject = VisualTreeHelper.GetChild(argp_combo, 0)
            If Not TypeOf rootChild Is Grid Then
                Throw New WorkFrame.WorkFrameException("25620,GetTextBoxInComboBox")
            Else

                Dim l_count As Integer = VisualTreeHelper.GetChildrenCount(rootChild)
                If l_count < 3 Then
                    Throw New WorkFrame.WorkFrameException("25630,GetTextBoxInComboBox")
                End If
                Dim l_theControl As DependencyObject = VisualTreeHelper.GetChild(rootChild, 2)
                If Not TypeOf l_theControl Is TextBox Then
                    Throw New WorkFrame.WorkFrameException("25640,GetTextBoxInComboBox")
                End If
                Return CType(l_theControl, TextBox)

            End If

        End Function

#Region " ファイル制御ライブラリ "

        ' 入力モードでオープンされたファイル
        Friend Class OpenedInputFile

            ''' <summary>
            ''' Link to the next older open file in the list whose head is openedInputFiles; closing
            ''' a record leaves this link in place.
            ''' </summary>
            Friend NextFile As OpenedInputFile = Nothing ' 次の要素へのリンク
            Friend ReadOnly FilePath As String
            Friend ReadOnly Mode As System.IO.FileMode
            Friend BaseStream As IO.Stream
            Friend Reader As IO.StreamReader
            ''' <summary>
            ''' Nothing until ReadLineText sees the stream position reach its length. From then on
            ''' it holds the text the reader still had buffered, and an empty string means every
            ''' line has been returned.
            ''' </summary>
            Friend RemainingText As String = Nothing ' 末尾まで読み込んだ残りの行
            Friend AsTypeMode As String = Nothing
            Friend AsTypeName As String = Nothing

            Friend Sub New(ByVal filePath As String, ByVal mode As FileMode)
                Me.FilePath = filePath
                Me.Mode = mode
            End Sub

        End Class

        ' 出力モードでオープンされたファイル
        Friend Class OpenedOutputFile

            ''' <summary>
            ''' Link to the next older record in the openedOutputFiles list.
            ''' </summary>
            Friend NextFile As OpenedOutputFile = Nothing ' 次の要素へのリンク
            Friend ReadOnly Mode As System.IO.FileMode
            Friend BaseStream As IO.Stream
            Friend Writer As IO.StreamWriter

            Friend Sub New(ByVal filePath As String, ByVal mode As FileMode)
                Me.Mode = mode
            End Sub

        End Class

#End Region

#Region " コレクションヘルパークラス "

        ''' <summary>
        ''' Thin wrapper over a Hashtable. Add throws ArgumentException for a key that is already
        ''' present, and GetValue gives Nothing for a missing key.
        ''' </summary>
        Friend Class HashWrapper

            Private table As New Hashtable

            Friend Sub New()

            End Sub

            Public Sub Add(ByVal pm_key As Object, ByVal pm_value As Object)

                table.Add(pm_key, pm_value)

            End Sub

            Friend Function GetValue(ByVal key As Object) As Object

                If table.ContainsKey(key) Then
                    Return table(key)
                Else
                    Return Nothing
                End If

            End Function

            Friend Function ContainsKey(ByVal key As Object) As Boolean

                Return table.ContainsKey(key)

            End Function

            Friend Function GetValues() As IEnumerator

                Return table.Values.GetEnumerator()

            End Function


            Friend Function GetKeys() As Object()

                Dim i As Integer = 0

                ' For an empty table, Count - 1 is -1, which creates an empty array; keys follow
                ' Hashtable enumeration order, not insertion order.
                Dim keyArray As Object() = New Object(table.Count - 1) {}

                For Each ci As Object In table.Keys
                    keyArray(i) = ci
                    i += 1
                Next

                Return keyArray

            End Function

            Friend Function GetTable() As Hashtable

                Return table

            End Function

        End Class

        ''' <summary>
        ''' Thin wrapper over an ArrayList with zero-based indexes. For Each uses the ArrayList
        ''' enumerator, which throws if the list changes during the loop.
        ''' </summary>
        Friend Class ListWrapper
            Implements IEnumerable

            Private items As New ArrayList

            Friend Sub New()

            End Sub

            Public Sub Add(ByVal pm_item As Object)

                items.Add(pm_item)

            End Sub

            Friend Function GetItem(ByVal index As Integer) As Object

                Return items(index)

            End Function

            Friend Sub Clear()

                items.Clear()

            End Sub

            Friend Function Count() As Integer

                Return items.Count

            End Function

            Friend Sub RemoveAt(ByVal index As Integer)

                items.RemoveAt(index)

            End Sub

            Friend Sub SetItem(ByVal index As Integer, ByVal item As Object)

                items(index) = item

            End Sub

            Friend Function GetList() As ArrayList

                Return items

            End Function

            ''' <summary>
            ''' Every element must be assignable to elementType; otherwise ToArray throws
            ''' InvalidCastException.
            ''' </summary>
            Friend Function ToArray(ByVal elementType As System.Type) As Array

                Return items.ToArray(elementType)

            End Function

            ''' <summary>
            ''' ArrayList.Sort compares the items through IComparable, so they must all be
            ''' comparable with each other.
            ''' </summary>
            Friend Sub Sort()

                items.Sort()

            End Sub

            Friend Function GetItemEnumerator() As IEnumerator

                Return items.GetEnumerator()

            End Function

            Private Function System_Collections_IEnumerable_GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator

                Return GetItemEnumerator()

            End Function

        End Class

#End Region

#Region " MouseCursor クラス "

        ''' <summary>
        ''' Holds one WPF Cursor; the three shared instances cover the arrow, the wait cursor and
        ''' the text I-beam.
        ''' </summary>
        Friend Class MouseCursor

            Private cursorValue As Cursor
            Friend Shared ReadOnly Arrow As New MouseCursor(Cursors.Arrow)
            Friend Shared ReadOnly Wait As New MouseCursor(Cursors.Wait)
            Friend Shared ReadOnly IBeam As New MouseCursor(Cursors.IBeam)

            Friend Sub New(ByVal value As Cursor)

                cursorValue = value

            End Sub

            Friend Function GetCursor() As Cursor

                Return cursorValue

            End Function

        End Class

#End Region

    End Class
End Namespace
