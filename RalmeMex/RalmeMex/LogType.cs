/*
 * Names three kinds of log entry, with underlying values 0, 1, 2 in declaration order.
 */
namespace RalmeMex
{
	public enum LogType {Info, Message, Exception};
}
