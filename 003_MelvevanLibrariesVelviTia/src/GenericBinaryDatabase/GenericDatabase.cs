using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.InteropServices;

namespace Melvevan.Libraries.VelviTia.GenericBinaryDatabase
{
    // A generic binary database made out of structures of type T where T is struct
    // Not thread safe due to lack of necessity and the method Dispose hides in plain sight. It's time consuming and probably not needed
    // so use wisely
    public class GenericDatabase<T> : IDisposable where T : struct
    {
        private readonly string _fileName;
        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="fileName">Name of database</param>
        public GenericDatabase(string fileName, bool forceNew)
        {
            _fileName = fileName;
            // forceNew deletes the file and returns at once, so validation is skipped. The file is
            // recreated by the first append or read.
            if (forceNew && File.Exists(_fileName))
            {
                File.Delete(_fileName);
                return;
            }

            // A file whose length is not a whole number of records is set aside, and the next
            // append starts a new file. File.Move throws if a .bad file of that name already
            // exists.
            if (!Validate() && File.Exists(_fileName))
            {
                File.Move(_fileName, _fileName + ".bad");  // Rename and continue
            }
        }

        /// <summary>
        /// Size of a structure of type T
        /// </summary>
        public static int RecordSize => Marshal.SizeOf(typeof(T));

        /// <summary>
        /// Validate file. If it is not a multiple of the struct size it'll return false
        /// </summary>
        /// <returns>true if file size is a multiple of struct Size, false otherwise</returns>
        public bool Validate()
        {
            return Validate(_fileName);
        }

        // Actual validation logic
        // A file might have that extension, but different format, we will never know,
        // Also we might have a .tmp file that we need to validate...
        // so this validator deals only with the file size not the extension
        private bool Validate(string localFilename)
        {
            bool retVal = false;
            if (File.Exists(localFilename))
            {
                FileInfo fileInfo = new FileInfo(localFilename);
                // A zero-length file is a multiple of any size, so an empty database counts as
                // valid.
                retVal = (fileInfo.Length % RecordSize) == 0;  // Must be exactly a multiple
            }

            return retVal;
        }

        /// <summary>
        /// Appends records to the end of the file
        /// </summary>
        /// <param name="records">Records to be inserted</param>
        public void AppendRecords(IEnumerable<T> records)
        {
            // The file is opened and closed on each call, so no handle is held between calls. The
            // lock serializes the methods that take it on this instance only.
            lock (this)
            {
                using (BinaryWriter writer = new BinaryWriter(new FileStream(_fileName, FileMode.Append)))
                {
                    foreach (T record in records)
                    {
                        byte[] recordBytes = StructToByteArray(record);
                        writer.Write(recordBytes);
                    }
                }
            }
        }

        /// <summary>
        /// Appends a record to the end of the file
        /// </summary>
        /// <param name="record">Record to be inserted</param>
        public void AppendRecord(T record)
        {
            lock (this)
            {
                byte[] recordBytes = StructToByteArray(record);
                using (BinaryWriter writer = new BinaryWriter(new FileStream(_fileName, FileMode.Append)))
                {
                    writer.Write(recordBytes);
                }
            }
        }

        // Transforms a structure into a byte array
        private byte[] StructToByteArray(T record)
        {
            byte[] retVal = new byte[Marshal.SizeOf(record)];
            GCHandle recordBytes = GCHandle.Alloc(retVal, GCHandleType.Pinned);  // Pin it in memory so we can copy the struct into the byte array
            // The array is pinned so its address stays fixed while the struct is marshalled into
            // it. false means nothing is freed at the target first, which suits a new array.
            Marshal.StructureToPtr(record, recordBytes.AddrOfPinnedObject(), false);
            recordBytes.Free();
            return retVal;
        }

        // Transforms a byte array into a struct
        private T ByteArrayToStruct(BinaryReader reader)
        {
            // Near the end of the stream ReadBytes can return fewer than RecordSize bytes.
            // PtrToStructure still reads RecordSize bytes from the pinned address.
            byte[] bytes = reader.ReadBytes(RecordSize);
            GCHandle recordBytes = GCHandle.Alloc(bytes, GCHandleType.Pinned);
            T retVal = (T)Marshal.PtrToStructure(recordBytes.AddrOfPinnedObject(), typeof(T));
            recordBytes.Free();
            return retVal;
        }

        // Opens as a binary reader. MUST be disposed when done
        private BinaryReader OpenBinaryReader()
        {
            // OpenOrCreate creates an empty file when none exists, so reads never fail for a
            // missing file. FileShare.ReadWrite lets appends proceed while a reader is open.
            return new BinaryReader(new FileStream(_fileName, FileMode.OpenOrCreate, FileAccess.Read, FileShare.ReadWrite));
        }

        /// <summary>
        /// Reduces the database to the desired size by removing older records
        /// </summary>
        /// <param name="databaseSizeMB">Size in MB. NOTE: This is NOT matching Windows (not even MacOS) calculation as they use 
        /// 1000Kb * 1000 b instead of the 1024 * 1024</param>
        /// <returns>true is size reduced, false if database is corrupt or databaseSizeMB is not met</returns>
        public bool ReduceToSize(long databaseSizeMB)
        {
            bool retVal = false;
            lock (this)
            {
                if (Validate())
                {
                    string tempFilename = Path.ChangeExtension(_fileName, "wrk");
                    if (File.Exists(tempFilename))
                    {
                        File.Delete(tempFilename);
                    }
                    using (BinaryReader inputReader = OpenBinaryReader())
                    {
                        // The limit is converted in place from MB to bytes, 1024 * 1024 per MB. 2
                        // becomes 2097152.
                        databaseSizeMB = databaseSizeMB * 1024 * 1024;
                        // The work file is created only when trimming is needed. Otherwise
                        // Validate on it finds no file and the method returns false.
                        if (inputReader.BaseStream.Length > databaseSizeMB)
                        {
                            // Start at the first whole record that leaves at most the limit.
                            // Integer division rounds down, so the kept tail can exceed the limit
                            // by up to one record less one byte. Example: a limit of 1 MB (1048576
                            // bytes), a file of 1048600 bytes and RecordSize 16 give startRecord
                            // 1, which keeps 1048584 bytes.
                            long startRecord = (inputReader.BaseStream.Length - databaseSizeMB) / RecordSize;
                            inputReader.BaseStream.Seek(startRecord * RecordSize, SeekOrigin.Begin);

                            using (BinaryWriter outputWriter = new BinaryWriter(new FileStream(tempFilename, FileMode.Create)))
                            {
                                while (inputReader.BaseStream.Position < inputReader.BaseStream.Length)
                                {
                                    // The loop copies in fixed chunks rather than per record.
                                    // Every chunk except the last is read in full, so the copy
                                    // keeps the record alignment set by the seek.
                                    outputWriter.Write(inputReader.ReadBytes(81960));
                                }
                            }
                        }
                    }

                    // The original is replaced only if the work file holds whole records. A stale
                    // .wrk left from an earlier run was deleted above.
                    if (Validate(tempFilename))
                    {
                        string bakFilename = Path.ChangeExtension(_fileName, "bak");
                        if (File.Exists(bakFilename))
                        {
                            File.Delete(bakFilename);
                        }

                        // The current file must be moved to .bak before the work file takes its
                        // name, because File.Move does not overwrite an existing target. The old
                        // .bak was deleted above for the same reason.
                        File.Move(_fileName, bakFilename);
                        File.Move(tempFilename, _fileName);
                        retVal = true;
                    }
                }
            }

            return retVal;
        }

        /// <summary>
        /// Enumerates over all records
        /// </summary>
        /// <param name="scanAction">method of signature T-&lt;bool> used to abort or not the scanning</param>
        public void Enumerate(Func<T, bool> scanAction)
        {
            lock (this)
            {
                using (BinaryReader reader = OpenBinaryReader())
                {
                    while (reader.BaseStream.Position < reader.BaseStream.Length)
                    {
                        T counter = ByteArrayToStruct(reader);
                        // Scanning stops at the first record for which the callback returns false.
                        // The lock is held for the whole scan, including the callback.
                        if (!scanAction(counter))
                        {
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Finds a specific record by value using an internal custom fuzzy binary search
        /// </summary>
        /// <param name="searchValue">Value to search</param>
        /// <param name="valueGetter">lambda expression that extracts value to search and compare</param>
        /// <param name="isEndSearch">controls bounds checking. Set to true to find the last record with value searchValue
        /// sets to false to find the first record (by default)</param>
        /// <param name="startHint">Binary search start hint. Use if you already know for example that the record you are looking for resides after or before a certain number
        /// </param>
        /// <typeparam name="TValue">comparable type T</typeparam>
        /// <returns>number of the requested record or null on error or not found</returns>
        public long? FindRecordNumber<TValue>(TValue searchValue, Func<T, TValue> valueGetter, bool isEndSearch, long? startHint = null) where TValue : IComparable
        {
            return FuzzyBinarySearch(searchValue, valueGetter, isEndSearch, startHint);
        }

        /// <summary>
        /// Finds all records with a specific value using an internal custom fuzzy binary search
        /// </summary>
        /// <param name="startValue">value to start searching from</param>
        /// <param name="endValue">value to search up to</param>
        /// <param name="valueGetter">lambda expression that selects the value to search</param>
        /// <param name="isMatch">lambda expression containing additional match logic over the the record fields if you don't simply want all in the range.
        /// Set to null to bring everything in the range</param>
        /// <typeparam name="TValue">Type of comparable use to search. This type must be passed in-band and not inferred
        /// due to the return of compiled lambda expressions</typeparam>
        /// <returns>List of records found</returns>
        public List<T> FindRecords<TValue>(TValue startValue, TValue endValue, Func<T, TValue> valueGetter, Func<T, bool> isMatch) where TValue : IComparable
        {
            if (startValue.CompareTo(valueGetter(GetLastRecord())) > 0 || endValue.CompareTo(valueGetter(GetFirstRecord())) < 0)
            {
                return new List<T>();
            }

            long? firstRecord = FindRecordNumber(startValue, valueGetter, false);
            // Passing the first match as the hint narrows the end search to records at or after
            // it. A null hint falls back to 0.
            long? lastRecord = FindRecordNumber(endValue, valueGetter, true, firstRecord);
            return GetRecords(firstRecord, lastRecord, isMatch);
        }

        // Performs a fuzzy binary search by value. This is log2(n) scan complexity.
        private long? FuzzyBinarySearch<TValue>(TValue searchValue, Func<T, TValue> valueGetter, bool isEndSearch, long? startHint = null) where TValue : IComparable
        {
            long? retVal = null;

            // Do we even have that record
            TValue firstValue = valueGetter(GetFirstRecord());
            // Records must be sorted ascending by the value valueGetter returns, or the halving
            // below can settle on the wrong record. On an empty file GetFirstRecord and
            // GetLastRecord return a default T, so these bounds checks compare against default
            // values.
            if (firstValue.CompareTo(searchValue) > 0)
            {
                return null;  // No such record (above first value record)
            }

            TValue lastValue = valueGetter(GetLastRecord());
            if (lastValue.CompareTo(searchValue) < 0)
            {
                return null;  // No such record (below first last record)
            }

            // We use fuzzy search. Exact matches do not work for IP addresses, timestamps, simply
            // because multiple rows will contain the same IP/Timestamp
            long start = (startHint ?? 0) - (isEndSearch ? 0 : 1);  // Range -1 - numOfRecords-1
            // The loop keeps start on the "before" side and end on the "after" side. With end one
            // past the last index, a search never reads beyond the file. Example with 8 records
            // in an end search: start 0, end 8, middle 4. A start search begins at -1.
            long end = TotalRecords;  // Range 0 - numOfRecords-1
            long middle = (start + end) / 2;  // We need no rounding. we rely on integer truncation spanning from start to end
            do
            {
                T record = GetRecord(middle);
                TValue possibleMatch = valueGetter(record);
                int comp = possibleMatch.CompareTo(searchValue);
                if (isEndSearch)
                {
                    // For an end search, equal values move start forward, so start stops on the
                    // last record whose value is at most searchValue.
                    if (comp <= 0)
                    {
                        start = middle;
                    }
                    else
                    {
                        end = middle;
                    }
                }
                else
                {
                    // For a start search, equal values move end back, so end stops on the first
                    // record whose value is at least searchValue. That record is end, which is
                    // returned below.
                    if (comp < 0)
                    {
                        start = middle;
                    }
                    else
                    {
                        end = middle;
                    }
                }

                middle = (start + end) / 2;
                // The loop exits only once start and end are adjacent. Example: start 3, end 4,
                // so a start search returns 4 and an end search returns 3.
                if ((end - start) == 1)  // Last step, out the door...
                {
                    // A start search returns end. Since start begins one before the first record,
                    // record 0 is returned when it matches.
                    retVal = isEndSearch ? start : end;
                }

            }
            while (retVal == null);

            return retVal;
        }

        /// <summary>
        /// Finds all records with a specific value using an internal custom fuzzy binary search
        /// </summary>
        /// <param name="isMatch">Method of signature T-&lt;bool> used to determine non-trivial matches. Pass null to match everything</param>
        /// <param name="abort">Method of signature T-&lt;bool> used to abort or not the scanning. Pass null to not abort</param>
        /// <returns>List of records found</returns>
        public List<T> SequentialFindRecords(Func<T, bool> isMatch, Func<T, bool> abort)
        {
            List<T> retVal = new List<T>();
            long record = 0;
            using (BinaryReader reader = OpenBinaryReader())
            {
                while (reader.BaseStream.Position < reader.BaseStream.Length)
                {
                    T current = ByteArrayToStruct(reader);
                    if (isMatch == null || isMatch(current))
                    {
                        retVal.Add(current);
                    }

                    // abort runs after the match test, so the record that stops the scan can
                    // already be in the result. This scan and the reads below take no lock.
                    if (abort?.Invoke(current) == true)
                    {
                        break;
                    }

                    record++;
                }
            }
 
            return retVal;
        }

        /// <summary>
        /// Retrieves a particular record by its number and returns it as a strong type
        /// </summary>
        /// <param name="recordNumber">Record number to retrieve</param>
        /// <returns>Requested strongly type record. Returns a default record if the requested one is beyond the end of the database</returns>
        public T GetRecord(long recordNumber)
        {
            T retVal = new T();
            using (BinaryReader inputReaderBinary = OpenBinaryReader())
            {
                // Offsets past the end are clamped to the end. The position check below then
                // fails, so the default T is returned instead of throwing.
                long byteOffset = recordNumber * RecordSize;
                if (byteOffset > inputReaderBinary.BaseStream.Length)
                {
                    byteOffset = inputReaderBinary.BaseStream.Length;
                }

                inputReaderBinary.BaseStream.Seek(byteOffset, SeekOrigin.Begin);
                if (inputReaderBinary.BaseStream.Position < inputReaderBinary.BaseStream.Length)
                {
                    retVal = ByteArrayToStruct(inputReaderBinary);
                }
            }

            return retVal;
        }

        /// <summary>
        /// Retrieves a specific number of records either at the beginning or at the end
        /// </summary>
        /// <param name="count">Number of records</param>
        /// <param name="fromEnd">true to retrieve from the end, false to retrieve from the beginning</param>
        /// <returns>Specific number of records requested</returns>
        public List<T> GetRecords(int count, bool fromEnd, Func<T, bool> isMatch)
        {
            long start;
            long end;
            // The bounds are passed on as inclusive record numbers. A negative start is clamped to
            // 0 by the overload.
            if (fromEnd)
            {
                end = TotalRecords - 1;   // Start from the last record
                start = end - count + 1;
            }
            else
            {
                start = 0;                // Start from the first records
                end = count - 1;          // specific number requested...
            }

            return GetRecords(start, end, isMatch);
        }

        /// <summary>
        /// Retrieves a partial contiguous set of records
        /// </summary>
        /// <param name="start">Number of starting record or null for start of file</param>
        /// <param name="end">Number of ending record or null for end of file</param>
        /// <param name="isMatch">Method used to determine matches. Pass null to match everything</param>
        /// <returns>A list with all records within start and end ranges</returns>
        public List<T> GetRecords(long? start, long? end, Func<T, bool> isMatch)
        {
            List<T> retVal = new List<T>();
            long startRecord = Math.Max(start ?? 0,0);
            // Both bounds are inclusive record numbers. endRecord is clamped to the last record,
            // and a null end means the last record. On an empty file endRecord is -1, so endByte
            // is 0 and nothing is read.
            long endRecord = Math.Min(end ?? (TotalRecords - 1), TotalRecords - 1);
            long startByte = startRecord * RecordSize;
            // The byte one past endRecord. Example: records 2 to 4 with RecordSize 16 span bytes
            // 32 to 80.
            long endByte = (endRecord + 1) * RecordSize;
            long record = startRecord;

            using (BinaryReader reader = OpenBinaryReader())
            {
                reader.BaseStream.Seek(startByte, SeekOrigin.Begin);
                while (reader.BaseStream.Position < endByte)
                {
                    T current = ByteArrayToStruct(reader);
                    if (isMatch == null || isMatch(current))
                    {
                        retVal.Add(current);
                    }

                    record++;
                }
            }

            return retVal;
        }

        /// <summary>
        /// Returns the first record of the database
        /// </summary>
        /// <returns>A record of type T</returns>
        public T GetFirstRecord()
        {
            return GetRecord(0);
        }

        /// <summary>
        /// Returns the last record of the database
        /// </summary>
        /// <returns>A record of type T</returns>
        public T GetLastRecord()
        {
            return GetRecord(TotalRecords - 1);
        }

        /// <summary>
        /// Returns the total number of <see cref="GenericDatabase{T}"/> records
        /// </summary>
        /// <returns>total number of records in the database</returns>
        public long TotalRecords
        {
            get
            {
                long retVal = 0;
                using (FileStream inputStreams = new FileStream(_fileName, FileMode.OpenOrCreate, FileAccess.Read, FileShare.ReadWrite))
                {
                    if (inputStreams.Length > 0)
                    {
                        using (BinaryReader fileReader = new BinaryReader(inputStreams))
                        {
                            // Integer division ignores a trailing partial record. For example, 100
                            // bytes with RecordSize 16 gives 6 records.
                            retVal = fileReader.BaseStream.Length / RecordSize;
                        }
                    }
                }

                return retVal;
            }
        }

        #region IDisposable Support
        private bool disposedValue = false;

        protected virtual void Dispose(bool disposing)
        {
            if (!disposedValue)
            {
                // No resources are held between calls, so disposing only sets the flag.
                disposedValue = true;
            }
        }

        /// <summary>
        /// Dispose method. As of .NET Standard 2.0 It doesn't do much and since this object is NOT thread safe
        /// seems of little use to me
        /// </summary>
        public void Dispose()
        {
            Dispose(true);
        }
        #endregion
    }
}
