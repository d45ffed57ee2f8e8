SELECT
  CodePoint,
  convert(char(6),cast(CodePoint as binary(3)),2) [Hex],
  uchar(CodePoint) [Char],
  [Group],
  Name
FROM XXX a
