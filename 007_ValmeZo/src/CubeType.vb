' Distinguishes fact cubes, numbered 0, from dimension cubes, which take 1.
Imports Sydadex.Sql

Public Enum CubeType
	Fact = 0
	Dimension
End Enum
