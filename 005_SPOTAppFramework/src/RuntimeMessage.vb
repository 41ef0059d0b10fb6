''' <summary>
''' Message envelope with routing fields, a byte payload and timing data; each new instance gets a
''' fresh ID, a local start time, recipient Any, fire-and-forget durability and an empty timing
''' dictionary, while Completed stays at its default until set.
''' </summary>
Public Class RuntimeMessage

	Public Property RuntimeVersion As String

	Public Property ID As Guid = Guid.NewGuid
	Public Property Handler As String
	Public Property MessageType As String
	Public Property Sender As String
	Public Property Recipient As RuntimeMessageTarget = RuntimeMessageTarget.Any
	Public Property RecipientID As Guid
	Public Property Durability As RuntimeMessageDurability = RuntimeMessageDurability.FireAndForget
	Public Property Content As Byte()

	Public Property SerializedLength As Long
	Public Property Started As Date = Date.Now
	Public Property Completed As Date
	Public Property Timings As Dictionary(Of String, Date) = New Dictionary(Of String, Date)

End Class
