/*
 * Queues SQLite write commands through a dataflow pipeline that groups them into batches of up to
 * 50. Each batch runs, one at a time, in a single transaction on one shared connection, which also
 * serves read queries. Callers open the connection first with CreateOrOpenAsync or
 * OpenExistingAsync, then submit commands with SubmitCommandAsync, which raises pendingCount; each
 * finished batch lowers it again. EnqueueWriteAsync lets a caller wait for a flush: it queues a
 * waiter and forces out a partial batch, and WriteBatchAsync completes that waiter once the batch
 * holding its command has run or no work is left. CompleteAsync drains the pipeline and Close2
 * releases the connection.
 */
using System;
using System.Collections.Concurrent;
using System.Data.Common;
using System.Data.SQLite;
using System.IO;
using System.Threading;
using System.Threading.Tasks;
using System.Threading.Tasks.Dataflow;
using App.Resources;
using Diagnostics2;

namespace ExportTasks
{
    internal sealed partial class SqliteWriter
    {
        private SQLiteConnection connection;
        private string connectionString;
        /// <summary>
        /// Waiters from EnqueueWriteAsync in arrival order. Each task's AsyncState holds the
        /// command whose batch releases it, or null if the next batch to run releases it.
        /// </summary>
        private ConcurrentQueue<TaskCompletionSource<SQLiteCommand>> flushWaiters;
        private readonly Guid sessionId;
        private readonly string databasePath;
        private readonly CancellationToken cancellationToken;
        private readonly BatchBlock<SQLiteCommand> batchBlock;
        private readonly ActionBlock<SQLiteCommand[]> writerBlock;
        /// <summary>
        /// Counts commands submitted but not yet through a batch. It is read and changed only
        /// through Interlocked, since submitters and the writer block run on different threads.
        /// </summary>
        private long pendingCount;

        internal SqliteWriter(string path, CancellationToken token)
        {
            databasePath = path;
            cancellationToken = token;
            sessionId = Guid.NewGuid();
            // Groups up to 50 commands per batch, and with BoundedCapacity 50 at most 50 wait
            // here. A partial batch leaves only on TriggerBatch or Complete: 120 submissions give
            // two batches of 50, and the last 20 wait.
            batchBlock = new BatchBlock<SQLiteCommand>(50, new GroupingDataflowBlockOptions { BoundedCapacity = 50 });
            // Capacity 1 and parallelism 1 make batches run strictly one after another on the
            // shared connection, and hold back the batch block while one runs.
            writerBlock = new ActionBlock<SQLiteCommand[]>((entities) =>
            {
                return this.WriteBatchAsync(entities);
            }, new ExecutionDataflowBlockOptions
            {
                BoundedCapacity = 1,
                MaxDegreeOfParallelism = 1
            });
            // PropagateCompletion lets CompleteAsync finish the writer block by completing only
            // the batch block.
            this.batchBlock.LinkTo(writerBlock, new DataflowLinkOptions()
            {
                PropagateCompletion = true
            });
            flushWaiters = new ConcurrentQueue<TaskCompletionSource<SQLiteCommand>>();
        }

        public bool IsAcceptingWrites
        {
            get
            {
                // Becomes false for good once the token is cancelled. Write and read loops check
                // it before each item.
                return !cancellationToken.IsCancellationRequested;
            }
        }

        /// <summary>
        /// Runs one batch in a transaction and then settles flush waiters. Only the head waiter is
        /// examined, so at most one waiter is released here directly; the rest wait for later
        /// batches or for CancelPendingCommands in the finally block.
        /// </summary>
        private async Task WriteBatchAsync(SQLiteCommand[] commands)
        {
            bool releaseHead = false;
            TaskCompletionSource<SQLiteCommand> headWaiter = null;
            try
            {
                try
                {
                    SQLiteCommand headCommand = null;
                    // Peeked, not dequeued, so the waiter stays queued if this batch does not
                    // contain its command.
                    if (flushWaiters.TryPeek(out headWaiter) && headWaiter != null)
                    {
                        headCommand = headWaiter.Task.AsyncState as SQLiteCommand;
                    }
                    if (commands.Length > 0)
                    {
                        try
                        {
                            using (SQLiteTransaction transaction = connection.BeginTransaction())
                            {
                                foreach (SQLiteCommand command in commands)
                                {
                                    // After cancellation the remaining commands are skipped, but
                                    // those already run are still committed below.
                                    if (!IsAcceptingWrites)
                                    {
                                        break;
                                    }
                                    // The writer owns submitted commands: each is disposed once
                                    // executed.
                                    using (command)
                                    {
                                        if (command == headCommand)
                                        {
                                            releaseHead = true;
                                        }
                                        await ExecuteInTransactionAsync(transaction, command);
                                        DiagnosticLogger.Post(() => DiagnosticLogger.GetWriter().WriteLine(sessionId, StringTable.ReadText224(), StringTable.ReadText226(), new[] { databasePath, releaseHead ? string.Format(StringTable.ReadText240(), command.CommandText) : command.CommandText }));
                                    }
                                }
                                transaction.Commit();
                                DiagnosticLogger.Post(() => DiagnosticLogger.GetWriter().WriteLine(sessionId, StringTable.ReadText224(), StringTable.ReadText226(), new[] { databasePath, StringTable.ReadCommitMessage() }));
                            }
                        }
                        catch (Exception ex)
                        {
                            // An exception leaves the transaction uncommitted, so disposing it
                            // rolls back the whole batch. The error is only logged, and the batch
                            // still counts as done below.
                            DiagnosticLogger.GetWriter().WriteError(Guid.Empty, StringTable.ReadText224(), StringTable.ReadText226(), new[] { databasePath, ex.Message });
                        }
                    }
                    // The count was raised once per command when it was submitted, so it is
                    // lowered here by the batch size, once the batch has run, so that a flush
                    // during the batch still waits for it. A negative result means more commands
                    // arrived here than were counted, and that is only logged.
                    if (Interlocked.Add(ref pendingCount, -commands.Length) < 0L)
                    {
                        DiagnosticLogger.GetWriter().WriteWarning(sessionId, StringTable.ReadText224(), StringTable.ReadText226(), new[] { databasePath, StringTable.ReadText239() });
                    }
                    // A head waiter with no command is released by whichever batch runs first.
                    // Example: waiter W is queued with null state and any batch of 3 commands
                    // runs; headCommand is null, so W is dequeued and completed.
                    if (!releaseHead)
                    {
                        releaseHead = (headWaiter != null && headCommand == null);
                    }
                    headCommand = null;
                }
                catch (Exception ex)
                {
                    DiagnosticLogger.GetWriter().WriteError(sessionId, StringTable.ReadText224(), StringTable.ReadText226(), new[] { databasePath, ex.Message });
                }
            }
            finally
            {
                // TrySetResult does not throw if the waiter was already completed elsewhere.
                if (releaseHead && flushWaiters.TryDequeue(out headWaiter) && headWaiter != null)
                {
                    headWaiter.TrySetResult(null);
                }
                // Then releases all remaining waiters once no submitted command is left or writes
                // are cancelled. For example, pendingCount drops from 20 to 0 after a last batch
                // of 20, and every queued waiter completes.
                CancelPendingCommands();
            }
        }

        /// <summary>
        /// Creates the folder and database file when absent, then opens the shared connection used
        /// by all writes and reads. It must succeed before any command runs, and it returns false
        /// with a logged error instead of throwing.
        /// </summary>
        internal async Task<bool> CreateOrOpenAsync()
        {
            bool succeeded = true;
            try
            {
                if (!Directory.Exists(SharePointListExporter.DatabaseFolder))
                {
                    Directory.CreateDirectory(SharePointListExporter.DatabaseFolder);
                }
                if (!File.Exists(databasePath))
                {
                    SQLiteConnection.CreateFile(databasePath);
                    DiagnosticLogger.Post(LogDatabaseCreated);
                }
                connectionString = string.Format(StringTable.ReadText236(), databasePath);
                connection = new SQLiteConnection(connectionString);
                await connection.OpenAsync();
                // The update hook logs each row insert, update or delete made through this
                // connection.
                connection.Update += OnCreatedDatabaseUpdate;
                DiagnosticLogger.Post(LogConnectionOpened);
            }
            catch (Exception ex)
            {
                succeeded = false;
                DiagnosticLogger.GetWriter().WriteError(sessionId, StringTable.ReadText224(), StringTable.ReadText238(), new[] { ex.Message });
            }
            return succeeded;
        }

        /// <summary>
        /// Works like CreateOrOpenAsync but creates nothing: a missing file is logged and gives
        /// false.
        /// </summary>
        internal async Task<bool> OpenExistingAsync()
        {
            bool opened = true;
            try
            {
                if (!File.Exists(databasePath))
                {
                    DiagnosticLogger.GetWriter().WriteError(sessionId, StringTable.ReadText224(), StringTable.ReadText234(), new[] { StringTable.ReadText235(), databasePath });
                    return false;
                }
                connectionString = string.Format(StringTable.ReadText236(), databasePath);
                connection = new SQLiteConnection(connectionString);
                await connection.OpenAsync();
                connection.Update += OnOpenedDatabaseUpdate;
                DiagnosticLogger.Post(LogExistingConnectionOpened);
            }
            catch (Exception ex)
            {
                opened = false;
                DiagnosticLogger.GetWriter().WriteError(sessionId, StringTable.ReadText224(), StringTable.ReadText234(), new[] { ex.Message });
            }
            return opened;
        }

        /// <summary>
        /// ExecuteScalarAsync yields null when the query returns no row, so any row found means the
        /// page is recorded. This runs directly on the connection, outside the batch pipeline, and
        /// lets exceptions reach the caller.
        /// </summary>
        internal async Task<bool> PageExistsAsync(string filePath)
        {
            bool exists;
            using (SQLiteCommand command = new SQLiteCommand(StringTable.ReadText232(), connection))
            {
                command.Parameters.AddWithValue(StringTable.ReadText233(), filePath);
                exists = (await command.ExecuteScalarAsync()) != null;
            }
            return exists;
        }

        /// <summary>
        /// The count is raised before SendAsync, so a flush requested right after already sees this
        /// command as pending. The returned task finishes when the batch block accepts the command,
        /// which can wait while 50 are buffered; it does not wait for the write.
        /// </summary>
        internal Task SubmitCommandAsync(SQLiteCommand command)
        {
            Interlocked.Increment(ref pendingCount);
            return batchBlock.SendAsync(command);
        }

        /// <summary>
        /// Binds the command to the shared connection and the batch transaction, so callers can
        /// build commands without a connection.
        /// </summary>
        private Task<int> ExecuteInTransactionAsync(SQLiteTransaction transaction, SQLiteCommand command)
        {
            command.Connection = this.connection;
            command.Transaction = transaction;
            return command.ExecuteNonQueryAsync();
        }

        /// <summary>
        /// Completes every queued waiter once pendingCount has reached zero or writes are
        /// cancelled; otherwise the waiters are left for later batches. Failures while completing
        /// are logged, not thrown.
        /// </summary>
        internal void CancelPendingCommands()
        {
            try
            {
                if (Interlocked.Read(ref pendingCount) <= 0L || !IsAcceptingWrites)
                {
                    TaskCompletionSource<SQLiteCommand> waiter;
                    while (flushWaiters.TryDequeue(out waiter))
                    {
                        waiter?.SetResult(null);
                    }
                }
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetWriter().WriteError(sessionId, StringTable.ReadText224(), StringTable.ReadTextAt26650Length36(), new[] { ex.Message });
            }
        }

        /// <summary>
        /// Streams rows from a query on the shared connection into new entities passed to onEntity,
        /// and stops early on cancellation. Returns the number handed over; on an error it logs and
        /// returns the count reached so far.
        /// </summary>
        internal async Task<int> ReadEntities<TEntity>(SQLiteCommand command, Action<TEntity> onEntity) where TEntity : class, IDataEntity, new()
        {
            int count = 0;
            try
            {
                command.Connection = connection;
                using (DbDataReader reader = await command.ExecuteReaderAsync())
                {
                    while (await reader.ReadAsync())
                    {
                        if (!IsAcceptingWrites)
                        {
                            break;
                        }
                        TEntity entity = new TEntity();
                        entity.ReadEntity(reader);
                        onEntity(entity);
                        count++;
                    }
                }
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetWriter().WriteError(Guid.Empty, StringTable.ReadText224(), StringTable.ReadText228(), new[] { StringTable.ReadText231(), command.CommandText, ex.Message });
            }
            return count;
        }

        /// <summary>
        /// Uses the same row loop as ReadEntities; only the logged message differs.
        /// </summary>
        internal async Task<int> ReadEntitiesWithAction<TEntity>(SQLiteCommand command, Action<TEntity> onEntity) where TEntity : class, IDataEntity, new()
        {
            int count = 0;
            try
            {
                command.Connection = connection;
                using (DbDataReader reader = await command.ExecuteReaderAsync())
                {
                    while (await reader.ReadAsync())
                    {
                        if (!IsAcceptingWrites)
                        {
                            break;
                        }
                        TEntity entity = new TEntity();
                        entity.ReadEntity(reader);
                        onEntity(entity);
                        count++;
                    }
                }
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetWriter().WriteError(Guid.Empty, StringTable.ReadText224(), StringTable.ReadText230(), new[] { StringTable.ReadText231(), command.CommandText, ex.Message });
            }
            return count;
        }

        /// <summary>
        /// The callback can stop the read by returning false, and that entity is not counted. An
        /// error returns -1 instead of a partial count, so callers can tell failure from an early
        /// stop.
        /// </summary>
        internal async Task<int> ReadEntitiesAsync<TEntity>(SQLiteCommand command, Func<TEntity, Task<bool>> onEntityAsync) where TEntity : class, IDataEntity, new()
        {
            int count = 0;
            try
            {
                command.Connection = connection;
                using (DbDataReader reader = await command.ExecuteReaderAsync())
                {
                    while (await reader.ReadAsync())
                    {
                        if (!IsAcceptingWrites)
                        {
                            break;
                        }
                        TEntity entity = new TEntity();
                        entity.ReadEntity(reader);
                        if (!(await onEntityAsync(entity)))
                        {
                            break;
                        }
                        count++;
                    }
                }
            }
            catch (Exception ex)
            {
                count = -1;
                DiagnosticLogger.GetWriter().WriteError(Guid.Empty, StringTable.ReadText224(), StringTable.ReadText228(), new[] { StringTable.ReadText229(), command.CommandText, ex.Message });
            }
            return count;
        }

        /// <summary>
        /// Returns a task that completes when queued work is written. With commands pending, it
        /// queues a waiter tagged with command; that command only identifies the releasing batch
        /// and is not submitted here. Example: with 20 commands pending including C, the triggered
        /// batch of 20 contains C, so the waiter completes after it.
        /// </summary>
        internal Task EnqueueWriteAsync(SQLiteCommand command)
        {
            TaskCompletionSource<SQLiteCommand> waiter = null;
            if (Interlocked.Read(ref pendingCount) > 0L)
            {
                waiter = new TaskCompletionSource<SQLiteCommand>(command);
                this.flushWaiters.Enqueue(waiter);
                // Without the trigger, a batch below 50 would wait for more commands and the
                // waiter could stay unreleased.
                this.batchBlock.TriggerBatch();
                if (command != null)
                {
                    DiagnosticLogger.Post(() => DiagnosticLogger.GetWriter().WriteLine(sessionId, StringTable.ReadText224(), StringTable.ReadText226(), new[] { StringTable.ReadText227(), command.CommandText }));
                }
                return waiter.Task;
            }
            // With nothing pending, any leftover waiters are completed at once, and the returned
            // task finishes after a one-millisecond delay.
            if (this.flushWaiters.TryDequeue(out waiter))
            {
                do
                {
                    waiter?.SetResult(null);
                }
                while (this.flushWaiters.TryDequeue(out waiter));
            }
            return Task.Delay(1);
        }

        /// <summary>
        /// Completing the batch block lets its last partial batch out, and completion then flows to
        /// the writer block. Awaiting both means every accepted command has run; errors are logged,
        /// not rethrown.
        /// </summary>
        internal async Task CompleteAsync()
        {
            try
            {
                this.batchBlock.Complete();
                await Task.WhenAll(batchBlock.Completion, writerBlock.Completion);
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetWriter().WriteError(sessionId, StringTable.ReadText224(), StringTable.ReadText225(), new[] { ex.Message });
            }
        }

        /// <summary>
        /// Closes and disposes the shared connection. A batch still running at that point would be
        /// using it, so this belongs after CompleteAsync.
        /// </summary>
        internal void Close2()
        {
            if (connection != null)
            {
                (this.connection).Close();
                this.connection.Dispose();
            }
        }

        internal string DatabasePath
        {
            get
            {
                return this.databasePath;
            }
        }

        /// <summary>
        /// Posted by CreateOrOpenAsync when it has just created the file.
        /// </summary>
        private void LogDatabaseCreated()
        {
            DiagnosticLogger.GetWriter().WriteLine(sessionId, StringTable.ReadText224(), StringTable.ReadText238(), new[] { StringTable.ReadTextAt24792Length54(), databasePath });
        }

        /// <summary>
        /// Update handler attached by CreateOrOpenAsync; the event arguments are captured in the
        /// posted lambda.
        /// </summary>
        private void OnCreatedDatabaseUpdate(object s, UpdateEventArgs e)
        {
            DiagnosticLogger.Post(() => DiagnosticLogger.GetWriter().WriteLine(sessionId, StringTable.ReadText224(), StringTable.ReadText237(), new[] { e.Table, e.RowId.ToString(), e.Event.ToString() }));
        }

        private void LogConnectionOpened()
        {
            DiagnosticLogger.GetWriter().WriteLine(sessionId, StringTable.ReadText224(), StringTable.ReadText238(), new[] { this.connectionString, StringTable.ReadTextAt23372Length18() });
        }

        /// <summary>
        /// Update handler attached by OpenExistingAsync; it logs the same fields as
        /// OnCreatedDatabaseUpdate.
        /// </summary>
        private void OnOpenedDatabaseUpdate(object s, UpdateEventArgs e)
        {
            DiagnosticLogger.Post(() => DiagnosticLogger.GetWriter().WriteLine(sessionId, StringTable.ReadText224(), StringTable.ReadText237(), new[] { e.Table, e.RowId.ToString(), e.Event.ToString() }));
        }

        private void LogExistingConnectionOpened()
        {
            DiagnosticLogger.GetWriter().WriteLine(sessionId, StringTable.ReadText224(), StringTable.ReadText234(), new[] { this.connectionString, StringTable.ReadTextAt23372Length18() });
        }
    }
}
