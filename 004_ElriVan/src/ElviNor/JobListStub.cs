/*
 * Declares an empty class whose only member is a parameterless constructor.
 */
namespace ElviNor
{
    class JobListStub
    {
		public JobListStub()
		{
		}

	}
}
