' スタンドイン: メールソフト Outlook の代わり。COM のないここでは、Action が呼ぶメンバだけを持ち、
' Display はアイテムの内容をコンソールに書き出す（開かれるはずのものが利用者に見える）。

Public Enum OlItemType
	olMailItem
	olAppointmentItem
End Enum

Public Enum OlImportance
	olImportanceLow
	olImportanceNormal
	olImportanceHigh
End Enum

Public Class Application
	''' <summary>
	''' Every type but olMailItem gives an AppointmentItem here; Outlook creates the type asked for.
	''' </summary>
	Public Function CreateItem(ByVal ItemType As OlItemType) As Object
		If ItemType = OlItemType.olMailItem Then
			Return New MailItem()
		End If
		Return New AppointmentItem()
	End Function
End Class

Public Class MailItem
	Public [To] As String

	Public Sub Display()
		Console.WriteLine("Outlook MailItem To: " & [To])
	End Sub
End Class

Public Class AppointmentItem
	Public Start As Date
	Public Importance As OlImportance
	Public Subject As String

	Public Sub Display()
		Console.WriteLine("Outlook AppointmentItem Start: " & Start.ToString("s") & " Importance: " & Importance.ToString() & " Subject: " & Subject)
	End Sub
End Class
