/*
 * Enumerates the feedback kinds that IQuestion.get_FeedbackPreviewText takes as its argument.
 */
using System;
using System.Runtime.InteropServices;

namespace EVENGINE2Lib
{
	[Guid("EAFD6C3B-2957-11D8-9829-006008B066AC")]
	public enum FeedbackType
	{
		feedbackAll,
		feedbackCorrect,
		feedbackIncorrect,
		/// <summary>
		/// feedbackChoice1 has value 3, so choice n maps to n + 2.
		/// </summary>
		feedbackChoice1,
		feedbackChoice2,
		feedbackChoice3,
		feedbackChoice4,
		feedbackChoice5,
		feedbackChoice6,
		feedbackChoice7,
		feedbackChoice8
	}
}
