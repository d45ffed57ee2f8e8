SELECT
	GroupName,
	SubgroupName,
	Name,
	concat(uchar(c1),uchar(c2),uchar(c3),uchar(c4),uchar(c5),uchar(c6),uchar(c7),uchar(c8)) Emoji,
	uchar(c1) Char1,
	uchar(c2) Char2,
	uchar(c3) Char3,
	uchar(c4) Char4,
	uchar(c5) Char5,
	uchar(c6) Char6,
	uchar(c7) Char7,
	uchar(c8) Char8
FROM XXX a
