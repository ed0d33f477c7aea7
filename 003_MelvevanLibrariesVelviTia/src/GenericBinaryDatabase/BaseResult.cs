/*
 * Common base for result records, holding a Check value and a record number.
 */
namespace Melvevan.Libraries.VelviTia.GenericBinaryDatabase;

public abstract class BaseResult
{
	public int Check;
	public long RecordNumber;
}
