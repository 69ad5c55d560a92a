' Shows a dialog that lists POS printers found by PosExplorer and exposes the chosen one through
' SelectedName. Both buttons only close the form, so the caller reads SelectedName afterward.
Imports System.Windows.Forms
Imports Microsoft.PointOfService

Public Class PrinterSelect

    ''' <summary>
    ''' Returns the key of the first selected item, or Nothing when no item is selected.
    ''' </summary>
    Public ReadOnly Property SelectedName As String
        Get
            Dim source As IEnumerable(Of ListViewItem) = Me.ListView1.SelectedItems.OfType(Of ListViewItem)

            If source.Any Then
                Return source.First().Name
            Else
                Return Nothing
            End If
        End Get
    End Property

    Private Sub PrinterSelect_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim pos As New PosExplorer
        Dim gp As ListViewGroup = ListView1.Groups.Item("groupPos")

        Dim posPrinters = pos.GetDevices("PosPrinter").OfType(Of DeviceInfo)
        ' The first logical name becomes the item text and key (SelectedName), and any others
        ' become subitems.
        Dim items1 As ListViewItem() = posPrinters.Select(Function(d) New ListViewItem(d.LogicalNames) With {.Name = d.LogicalNames.FirstOrDefault()}).ToArray()

        ' The same items are added to the group and to the list, because they must belong to both
        ' to appear grouped.
        gp.Items.AddRange(items1)
        ListView1.Items.AddRange(items1)


    End Sub

    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub BtnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click
        Me.Close()
    End Sub


End Class
