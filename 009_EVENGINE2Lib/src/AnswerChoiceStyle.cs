/*
 * Declares the answer-choice style values, exposed to COM under a fixed GUID and numbered from
 * zero.
 */
using System;
using System.Runtime.InteropServices;

namespace EVENGINE2Lib
{
	[Guid("EAFD6C29-2957-11D8-9829-006008B066AC")]
	public enum AnswerChoiceStyle
	{
		cstylePlain,
		cstylePeriod,
		cstyleParenthesis,
		cstyleHollowCircle,
		cstyleFilledCircle
	}
}
