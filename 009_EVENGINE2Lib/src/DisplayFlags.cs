/*
 * Defines display options as single-bit flags, so values combine with bitwise OR and are tested
 * with AND; each member must stay a distinct power of two.
 */
using System;
using System.Runtime.InteropServices;

namespace EVENGINE2Lib
{
	[Guid("EAFD6C2E-2957-11D8-9829-006008B066AC")]
	public enum DisplayFlags
	{
		displayQuestionNumber = 0x01,
		displayInstruction = 0x02,
		displayNarrative = 0x04,
		displayNarrativeRef = 0x08,
		displayQuestion = 0x10,
		displayAnswer = 0x20,
		displayCheckmark = 0x40,
		displayRationale = 0x80,
		displayFeedback = 0x100,
		displayDifficulty = 0x200,
		displayReference = 0x400,
		displayLearningObjective = 0x800,
		displayNationalStandard = 0x1000,
		displayStateStandard = 0x2000,
		displayLocalStandard = 0x4000,
		displayTopic = 0x8000,
		displayKeywords = 0x10000,
		displayMiscellaneous = 0x20000,
		displayNotes = 0x40000,
		/// <summary>
		/// The OR of all nineteen single bits from 0x01 through 0x40000 (2^19 - 1 = 0x7FFFF), so a
		/// new flag also needs this mask widened.
		/// </summary>
		displayAll = 0x7FFFF
	}
}
