' Result of a persistence check: exists, create, or upgrade, numbered from one.
Namespace Pelvera.XPlica
	'*****************************************************************************
	Public Enum PersistanceCheckResult
		PersistanceExist = 1
		PersistanceCreate = 2
		PersistanceUpgrade = 3
	End Enum
End Namespace
