' Kinds of search term: phrase, number, or text with punctuation.
Imports System
Imports Microsoft.VisualBasic

Namespace ACCTivateApp.ACCTivate
	Public Enum SearchTermType
		PHRASE
		NUMBER
		WITH_PUNC
	End Enum
End Namespace
