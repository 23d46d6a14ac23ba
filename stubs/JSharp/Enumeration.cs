// Stand-in for java.util.Enumeration (J# runtime, vjslib): the members the own code calls.
namespace java.util
{
	public interface Enumeration
	{
		bool hasMoreElements();

		object nextElement();
	}
}
