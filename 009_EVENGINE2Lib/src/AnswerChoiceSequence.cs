/*
 * Enumerates the answer-choice lettering sequences as a COM-visible enum under a fixed GUID.
 */
using System;
using System.Runtime.InteropServices;

namespace EVENGINE2Lib
{
	[Guid("EAFD6C2C-2957-11D8-9829-006008B066AC")]
	public enum AnswerChoiceSequence
	{
		cseqABCDE,
		cseqABCDE_FGHIJ,
		cseqABCDE_FGHJK,
		cseqABCDE_JKLMN,
		cseqFGHIJ_ABCDE,
		cseqFGHJK_ABCDE,
		cseqJKLMN_ABCDE
	}
}
