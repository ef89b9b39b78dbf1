/*
 * Names the XML formats that SaveFile and SaveStream accept.
 */
using System;
using System.Runtime.InteropServices;

namespace EVENGINE2Lib
{
	[Guid("EAFD6C2F-2957-11D8-9829-006008B066AC")]
	public enum FileFormat
	{
		formatXmlDefault,
		formatXmlBank,
		formatXmlTest
	}
}
