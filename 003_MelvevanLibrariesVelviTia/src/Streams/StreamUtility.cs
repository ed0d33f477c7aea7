using System;
using System.IO;
using System.Threading;
using System.Threading.Tasks;

namespace Melvevan.Libraries.VelviTia.Streams;

/// <summary>
/// Extension methods that copy one stream into another and report progress as a (copied, total,
/// state) tuple; the overloads all funnel into the five-argument form.
/// </summary>
public static class StreamUtility
{
	private const int DEFAULTBUFFERSIZE = 81920;


	/// <summary>
	/// Copy to this stream from the source stream with Progress tracking
	/// </summary>
	/// <param name="source"></param>
	/// <param name="sourceLength"></param>
	/// <param name="destination"></param>
	/// <param name="bufferSize"></param>
	/// <param name="progress"></param>
	/// <param name="cancellationToken">Cancellation support</param>
	/// <returns></returns>
	public static async Task CopyToAsync(this Stream source, long sourceLength, Stream destination, int bufferSize, CopyToProgress progress, CancellationToken cancellationToken)
	{
		// Only zero means "use the default"; a negative size is passed on to the array allocation
		// as it stands.
		if (bufferSize == 0)
			bufferSize = DEFAULTBUFFERSIZE;

		var buffer = new byte[bufferSize];

		// A zero length means unknown, so it is taken from what remains after the current
		// position; streams that cannot seek throw here and leave it at zero.
		if (sourceLength == 0L)
		{
			try
			{
				sourceLength = source.Length - source.Position;
			}
			catch (Exception)
			{
				sourceLength = 0L;
			}
		}

		var totalBytesCopied = 0L;
		// Start is always reported, even for an empty source, so receivers can reset their timers.
		progress?.Report((totalBytesCopied, sourceLength, StreamStateEnum.Start));

		var bytesRead = -1;
		// Cancellation ends the loop quietly and is only thrown after the final report below.
		while (bytesRead != 0 && !cancellationToken.IsCancellationRequested)
		{
			bytesRead = await source.ReadAsync(buffer, 0, buffer.Length);
			// Checked again after the read so a cancelled copy does not write one more buffer.
			if (bytesRead == 0 || cancellationToken.IsCancellationRequested)
				break;
			await destination.WriteAsync(buffer, 0, bytesRead);

			totalBytesCopied += bytesRead;
			progress?.Report((totalBytesCopied, sourceLength, StreamStateEnum.Progress));
		}

		// Complete is sent only when at least one byte was copied; an empty copy gets Start and
		// nothing else.
		if (0L < totalBytesCopied)
		{
			progress?.Report((totalBytesCopied, sourceLength, StreamStateEnum.Complete));
		}
		// Throws after any Complete report, so a cancelled copy can still report a partial
		// Complete first.
		cancellationToken.ThrowIfCancellationRequested();
	}

	/// <summary>
	/// Copy to this stream from the source stream with Progress tracking
	/// </summary>
	/// <param name="source"></param>
	/// <param name="sourceLength"></param>
	/// <param name="destination"></param>
	/// <param name="progress"></param>
	/// <param name="cancellationToken">Cancellation support</param>
	/// <returns></returns>
	public static Task CopyToAsync(this Stream source, long sourceLength, Stream destination, CopyToProgress progress, CancellationToken cancellationToken)
		=> source.CopyToAsync(sourceLength, destination, 0, progress, cancellationToken);

	/// <summary>
	/// Copy to this stream from the source stream with Progress tracking
	/// </summary>
	/// <param name="source"></param>
	/// <param name="destination"></param>
	/// <param name="progress"></param>
	/// <param name="cancellationToken">Cancellation support</param>
	/// <returns></returns>
	public static Task CopyToAsync(this Stream source, Stream destination, CopyToProgress progress, CancellationToken cancellationToken)
		=> source.CopyToAsync(0, destination, 0, progress, cancellationToken);

	/// <summary>
	/// Copy to this stream from the source stream with Progress tracking
	/// </summary>
	/// <param name="source"></param>
	/// <param name="sourceLength"></param>
	/// <param name="destination"></param>
	/// <param name="progress"></param>
	/// <returns></returns>
	public static Task CopyToAsync(this Stream source, long sourceLength, Stream destination, CopyToProgress progress)
		=> source.CopyToAsync(sourceLength, destination, 0, progress, default);

	/// <summary>
	/// Copy to this stream from the source stream with Progress tracking
	/// </summary>
	/// <param name="source"></param>
	/// <param name="destination"></param>
	/// <param name="progress"></param>
	/// <returns></returns>
	public static Task CopyToAsync(this Stream source, Stream destination, CopyToProgress progress)
		=> source.CopyToAsync(0, destination, 0, progress, default);
}
