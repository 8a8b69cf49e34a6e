' Two grid controls make Enter move the cursor instead of leaving it in place. DataGridViewEx
' turns Enter into Tab navigation. clsDataGridViewEx sends Enter to ProcessRightKey, which moves
' through records laid out as pairs of rows, choosing the target cell by column and by
' ModVariable.igMeishoKikaku. It also raises a change flag on other dialog keys and refreshes the
' open editor when the current cell's value is changed in code.
Imports System.Windows.Forms

Class DataGridViewEx
    Inherits DataGridView
    'Enterキーでカーソルの移動
    Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
        ' Masking with Keys.KeyCode strips the modifier bits, so Enter with Shift or Ctrl held
        ' also counts as Enter.
        If (keyData And Keys.KeyCode) = Keys.Enter Then
            Return ProcessTabKey(keyData)
        End If
        Return MyBase.ProcessDialogKey(keyData)
    End Function

    Protected Overrides Function ProcessDataGridViewKey(ByVal e As KeyEventArgs) As Boolean
        ' Enter that reaches the grid's own key handling is also turned into Tab; only the key
        ' code is passed on, so modifiers are dropped here.
        If e.KeyCode = Keys.Enter Then
            Return ProcessTabKey(e.KeyCode)
        End If
        Return MyBase.ProcessDataGridViewKey(e)
    End Function

End Class
'=================================================================================
Public Class clsDataGridViewEx
    Inherits DataGridView
    ''' <summary>
    ''' Becomes True on any dialog key other than Enter. Nothing in this class clears it; it is
    ''' reset only through bChgFlag.
    ''' </summary>
    Private bgmChgFlag As Boolean = False

    Public Property bChgFlag() As Boolean
        Get
            Return bgmChgFlag
        End Get
        Set(ByVal value As Boolean)
            bgmChgFlag = value
        End Set
    End Property


    Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
        Dim keyflg As Keys
        keyflg = keyData And Keys.KeyCode

        Select Case keyflg
            Case Keys.Enter
                Return ProcessRightKey(keyData)
            Case Else
                ' No return here, so the key still goes on to the base handling below.
                bgmChgFlag = True
        End Select

        Return MyBase.ProcessDialogKey(keyData)

    End Function
    Public Function ProcessRightKey(ByVal keyData As Keys) As Boolean
        Dim irow As Integer
        ' The even row of the current pair: row 5 gives Int(2.5)*2 = 4, and row 4 stays 4. Rows
        ' irow and irow+1 form one record.
        irow = Int(CurrentCell.RowIndex / 2) * 2

        Try
            If (keyData And Keys.KeyCode) = Keys.Enter Then
                Select Case CurrentCell.ColumnIndex
                    Case ModVariable.COLMEISHO
                        ' Layout 1 goes from the top Meisho to the bottom one, then to Unit.
                        ' Layout 2 goes from the top row to Kikaku, while the bottom row falls
                        ' through. Layout 3 always goes to Unit. Other values fall through to base
                        ' handling.
                        Select Case ModVariable.igMeishoKikaku
                            Case 1 '改行なし
                                If CurrentCell.RowIndex Mod 2 = 0 Then
                                    CurrentCell = Rows(irow + 1).Cells("Meisho")
                                Else
                                    CurrentCell = Rows(irow).Cells("Unit")
                                End If
                                Return True
                            Case 2
                                If CurrentCell.RowIndex Mod 2 = 0 Then
                                    CurrentCell = Rows(irow).Cells("Kikaku")
                                    Return True
                                End If
                            Case 3
                                CurrentCell = Rows(irow).Cells("Unit")
                                Return True
                        End Select
                    Case ModVariable.COLUNIT
                        Return True
                    Case ModVariable.COLNUM
                        ' A value longer than 14 characters is reset to 0 and the cursor stays
                        ' put. If Value is Nothing, ToString throws, and the Catch handles it.
                        If CurrentCell.Value.ToString.Length > 14 Then
                            CurrentCell.Value = 0
                            Return True
                        End If
                        If CurrentCell.RowIndex Mod 2 = 0 Then
                            CurrentCell = Rows(irow + 1).Cells("Num")
                        Else
                            CurrentCell = Rows(irow).Cells("Tanka")
                        End If
                        Return True
                    Case ModVariable.COLTANKA
                        If CurrentCell.RowIndex Mod 2 = 0 Then
                            CurrentCell = Rows(irow + 1).Cells("Tanka")
                            Return True
                        Else
                            ' On the last pair there is no next record, so control falls through
                            ' to the base right-key move.
                            If irow + 2 <= Me.RowCount - 1 Then
                                CurrentCell = Rows(irow + 2).Cells("Meisho")
                                Return True
                            End If
                        End If
                    ' This Case is empty, so Enter on this column always gets the base behaviour.
                    Case ModVariable.COLKINGAKU
                    Case ModVariable.COLBIKO
                        If irow + 2 <= Me.RowCount - 1 Then
                            CurrentCell = Rows(irow + 2).Cells("Meisho")
                            Return True
                        End If
                End Select
            End If
        Catch ex As Exception
            Return True
        End Try
        Return MyBase.ProcessRightKey(keyData)
    End Function

    ''' <summary>
    ''' A value the code writes into the current cell while it is being edited goes into the open
    ''' editor too, as on Windows; Mono's grid leaves the editor's old text, which then overwrites
    ''' the value when the cell is left.
    ''' </summary>
    Protected Overrides Sub OnCellValueChanged(ByVal e As DataGridViewCellEventArgs)
        MyBase.OnCellValueChanged(e)
        ' The editor is refreshed only when the changed cell is the one being edited, so changes
        ' to other cells leave the typed text alone.
        If IsCurrentCellInEditMode AndAlso CurrentCellAddress.X = e.ColumnIndex AndAlso CurrentCellAddress.Y = e.RowIndex Then RefreshEdit()
    End Sub

End Class
'=================================================================================
Class DataSet1

End Class
