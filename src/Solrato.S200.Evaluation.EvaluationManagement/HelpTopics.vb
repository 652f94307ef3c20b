''' <summary>Help topics referred from anywhere in evaluation</summary>
Friend Enum HelpTopics
	''' <summary>Audit trail</summary>
	AuditTrail
End Enum
