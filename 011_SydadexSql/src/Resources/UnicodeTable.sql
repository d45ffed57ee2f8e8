select
  c.[num] AS CodePoint,
  if(c.num>65535,smallhex(0xD7C0+(c.num/1024))) highSurrogate,
  if(c.num>65535,smallhex(0xDC00+(c.num%1024))) lowSurrogate,
  CONVERT(CHAR(6), CONVERT(BINARY(3), c.[num]), 2) [hex],
  uchar(c.num)  [char],
  $'U+{hex}' 	Unicode,
  $'0x{hex}' Bin,
  $'&#x{hex}' HTML,
  if(c.num>65535,$'nchar(0x{smallhex(0xD7C0+(c.num/1024))})+nchar(0x{smallhex(0xDC00+(c.num%1024))})',$'nchar({c.num})') TSQL
from integers between 0 and 1114110 c
 WHERE  
 	c.[num] BETWEEN 0x000000 AND 0x014700 -- filter out 925,455 
  	OR c.[num] BETWEEN 0x016800 AND 0x030000 -- unmapped code
  	OR c.[num] BETWEEN 0x0E0001 AND 0x0E01EF -- points
