/*
 * Static helpers for resolving, listing, creating and deleting directories that pick between
 * standard System.IO calls and native calls according to path length. A path at or above
 * NativeMethods.MaxPath (MaxDirectoryPath for deletion) goes through LongPathNative.ToExtendedPath
 * or is shortened with GetShortPathName before the native call, while shorter paths use Directory
 * and DirectoryInfo. Most methods log failures through ErrorLog and then either return a fallback
 * value or rethrow. The ListFiles overloads recurse over LongPathNative.EnumerateDirectory, and
 * the two-argument EnsureDirectory depends on one static flag, parentDirectoryCreated, that is
 * shared by all of its calls.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text;
using ErrorLog = Pelvera.Windows.Application.Logging.ErrorLog;

namespace App.IO
{
	public static class FileSystemHelper
	{
		/// <summary>
		/// Returns the size reported by NativeFileMethods.GetFolderSize and passes its file and
		/// directory counts out. AllDirectories passes -1 as the second argument and any other
		/// option passes 0.
		/// </summary>
		public static long QueryFileCounts(string path, SearchOption searchOption, out int fileCount, out int directoryCount)
		{
			if (searchOption == SearchOption.AllDirectories)
			{
				return global::g.NativeFileMethods.GetFolderSize(path, -1, out fileCount, out directoryCount);
			}
			return global::g.NativeFileMethods.GetFolderSize(path, 0, out fileCount, out directoryCount);
		}

		public static string GetFullPath(string path)
		{
			// The buffer starts with room for the input plus a terminator. GetFullPathName returns
			// the size it needs when the buffer is too small, so a relative name like "a", whose
			// full form is longer than two characters, triggers the resize and second call below.
			StringBuilder stringBuilder = new StringBuilder(path.Length + 1);
			uint num = global::g.NativeMethods.GetFullPathName(path, (uint)stringBuilder.Capacity, stringBuilder, IntPtr.Zero);
			// A return above capacity is the required length, so the buffer grows to it and the
			// call is repeated. A zero return leaves the builder empty, so an empty string comes
			// back.
			if (num > stringBuilder.Capacity)
			{
				stringBuilder.Capacity = (int)num;
				num = global::g.NativeMethods.GetFullPathName(path, num, stringBuilder, IntPtr.Zero);
			}
			return stringBuilder.ToString();
		}

		public static bool IsDirectoryTreeEmpty(string Path)
		{
			// The one-argument ListFiles of this class calls EnumerateDirectory with
			// includeDirectories true and includeFiles false, so it reports subdirectories. Both
			// listings must be empty for the result to be true.
			return Enumerable.Count<string>(FileHelper.ListFiles(Path)) == 0 && Enumerable.Count<string>(FileSystemHelper.ListFiles(Path)) == 0;
		}

		/// <summary>
		/// Returns false only when the length is below MaxPath. At or above MaxPath, and when
		/// reading the length throws (a null path), the result is true, and the exception is logged
		/// first.
		/// </summary>
		internal static bool IsLongPath(string path)
		{
			try
			{
				long length = path.Length;
				if (length < g.NativeMethods.MaxPath)
				{
					return false;
				}
			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ccw(), Resources.Messages.dau(), ex.Message);
			}
			return true;
		}

		public static bool IsSystemDirectory(string path)
		{
			bool flag;
			// Long paths are decided by the native attribute call on the extended path, and that
			// result is not logged. This length test comes before the null and blank checks below.
			if (path.Length >= global::g.NativeMethods.MaxPath)
			{
				FileAttributes fileAttributes = global::g.NativeMethods.GetFileAttributes(LongPathNative.ToExtendedPath(path));
				return fileAttributes.HasFlag(FileAttributes.System);
			}
			if (path == null)
			{
				flag = false;
			}
			else
			{
				// Blank or whitespace-only paths count as not being system directories.
				if (path.Trim() == string.Empty)
				{
					flag = false;
				}
				else
				{
					DirectoryInfo directoryInfo = null;
					try
					{
						directoryInfo = new DirectoryInfo(path);
						flag = (directoryInfo.Attributes & FileAttributes.System) == FileAttributes.System;
					}
					catch (Exception)
					{
						// If DirectoryInfo cannot read the attributes, the native call on the
						// extended path decides, and its result returns at once without logging.
						FileAttributes fileAttributes = global::g.NativeMethods.GetFileAttributes(LongPathNative.ToExtendedPath(path));
						return fileAttributes.HasFlag(FileAttributes.System);
					}
					finally
					{
						directoryInfo = null;
					}
				}
			}
			// Only a system result reached through DirectoryInfo is logged.
			if (flag)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ccw(), Resources.Messages.bos(), path);
			}
			return flag;
		}

		/// <summary>
		/// Lists the immediate subdirectories of path, skipping system entries. The paths come back
		/// with the long-path prefix removed by LongPathNative.ToRelativePath. Any failure,
		/// including a path that is not a directory, is logged and an empty list is returned.
		/// </summary>
		public static List<string> ListFiles(string path)
		{
			List<string> result = new List<string>();
			long num = 0L;
			try
			{
				result = LongPathNative.EnumerateDirectory(path, "", true, false, false, out num);
			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ccw(), Resources.Messages.dat(), ex.Message);
			}
			return result;
		}

		/// <summary>
		/// Same listing, filtered by searchPattern. With AllDirectories each found entry is listed
		/// again with the same pattern. The top-level entries come first, followed by each entry's
		/// subtree in the order the entries were found.
		/// </summary>
		public static List<string> ListFiles(string path, string searchPattern, SearchOption searchOption)
		{
			List<string> list = new List<string>();
			long num = 0L;
			try
			{
				list.AddRange(LongPathNative.EnumerateDirectory(path, searchPattern, true, false, false, out num));
				if (searchOption == SearchOption.AllDirectories)
				{
					List<string> list2 = new List<string>();
					// Nested results are collected in list2 and appended after the loop, because
					// adding to list while enumerating it would throw.
					foreach (string path2 in list)
					{
						list2.AddRange(FileSystemHelper.ListFiles(path2, searchPattern, searchOption));
					}
					list.AddRange(list2);
				}
			}
			catch (Exception ex)
			{
				// A failure in a nested call is caught and logged inside that call, so its
				// siblings are still listed. A failure at this level logs the path and message and
				// returns whatever was gathered here.
				ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ccw(), Resources.Messages.das(), new object[]
				{
					path,
					ex.Message
				});
			}
			return list;
		}

		/// <summary>
		/// Unfiltered variant. Its recursion goes through the pattern overload with an empty
		/// pattern, which NormalizeSearchPattern replaces with bfi().
		/// </summary>
		public static List<string> ListFiles(string path, SearchOption searchOption)
		{
			List<string> list = new List<string>();
			long num = 0L;
			try
			{
				list.AddRange(LongPathNative.EnumerateDirectory(path, "", true, false, false, out num));
				if (searchOption == SearchOption.AllDirectories)
				{
					List<string> list2 = new List<string>();
					foreach (string path2 in list)
					{
						list2.AddRange(FileSystemHelper.ListFiles(path2, "", searchOption));
					}
					list.AddRange(list2);
				}
			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ccw(), Resources.Messages.dar(), new object[]
				{
					path,
					ex.Message
				});
			}
			return list;
		}

		/// <summary>
		/// Like the pattern overload, but includeSystem decides whether entries with the System
		/// attribute are kept, and the flag is passed down to every nested call.
		/// </summary>
		public static List<string> ListFiles(string path, string searchPattern, SearchOption searchOption, bool includeSystem)
		{
			List<string> list = new List<string>();
			long num = 0L;
			try
			{
				list.AddRange(LongPathNative.EnumerateDirectory(path, searchPattern, true, false, includeSystem, out num));
				if (searchOption == SearchOption.AllDirectories)
				{
					List<string> list2 = new List<string>();
					foreach (string path2 in list)
					{
						list2.AddRange(FileSystemHelper.ListFiles(path2, searchPattern, searchOption, includeSystem));
					}
					list.AddRange(list2);
				}
			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ccw(), Resources.Messages.daq(), new object[]
				{
					path,
					ex.Message
				});
			}
			return list;
		}

		/// <summary>
		/// Unfiltered form of the includeSystem overload; the flag is passed down through the
		/// recursion as well.
		/// </summary>
		public static List<string> ListFiles(string path, SearchOption searchOption, bool includeSystem)
		{
			List<string> list = new List<string>();
			long num = 0L;
			try
			{
				list.AddRange(LongPathNative.EnumerateDirectory(path, "", true, false, includeSystem, out num));
				if (searchOption == SearchOption.AllDirectories)
				{
					List<string> list2 = new List<string>();
					foreach (string path2 in list)
					{
						list2.AddRange(FileSystemHelper.ListFiles(path2, "", searchOption, includeSystem));
					}
					list.AddRange(list2);
				}
			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ccw(), Resources.Messages.dap(), new object[]
				{
					path,
					ex.Message
				});
			}
			return list;
		}

		/// <summary>
		/// Creates LongPath if it is missing. At MaxPath or longer it calls the native
		/// CreateDirectory on the extended path, which creates only the last component, so the
		/// parent must already exist. Shorter paths use Directory.CreateDirectory, which also
		/// creates any missing ancestors.
		/// </summary>
		internal static void EnsureDirectory(string LongPath)
		{
			if (LongPath.Length >= global::g.NativeMethods.MaxPath)
			{
				try
				{
					if (!FileSystemHelper.DirectoryExists(LongPath) && !global::g.NativeMethods.CreateDirectory(LongPathNative.ToExtendedPath(LongPath), IntPtr.Zero))
					{
						// The last Win32 error is read straight after the failed call. The
						// Win32Exception thrown here is caught by the catch below, so the failure
						// is logged twice before it propagates.
						int lastWin32Error = Marshal.GetLastWin32Error();
						Win32Exception ex = new Win32Exception(lastWin32Error);
						string message = ex.Message;
						ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ccw(), Resources.Messages.dan(), message);
						throw ex;
					}
				}
				catch (Exception ex2)
				{
					ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ccw(), Resources.Messages.dan(), ex2.Message);
					throw;
				}
				return;
			}
			if (!Directory.Exists(LongPath))
			{
				Directory.CreateDirectory(LongPath);
			}
		}

		/// <summary>
		/// Long-path variant that first creates a parent, found by cutting LongPath at its last
		/// CharacterToCheck. For example, "C:\a\b\c" with "\" gives the parent "C:\a\b", and then
		/// "C:\a\b\c" itself is created.
		/// </summary>
		internal static void EnsureDirectory(string LongPath, string CharacterToCheck)
		{
			if (LongPath.Length >= global::g.NativeMethods.MaxPath)
			{
				// parentDirectoryCreated is static and nothing in this class resets it. After the
				// first successful long-path call, the parent step is skipped for every later
				// path, whatever its parent is.
				if (!FileSystemHelper.parentDirectoryCreated)
				{
					string text = LongPath;
					int num = text.LastIndexOf(CharacterToCheck);
					// When CharacterToCheck does not occur in the path, the whole path is used as
					// the parent, so the leaf itself is created in this step.
					if (num > -1)
					{
						text = text.Remove(num);
					}
					if (!FileSystemHelper.DirectoryExists(text) && !global::g.NativeMethods.CreateDirectory(LongPathNative.ToExtendedPath(text), IntPtr.Zero))
					{
						try
						{
							int lastWin32Error = Marshal.GetLastWin32Error();
							Win32Exception ex = new Win32Exception(lastWin32Error);
							ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ccw(), Resources.Messages.dan(), new object[]
							{
								Resources.Messages.dao(),
								ex.Message
							});
							throw ex;
						}
						catch (Exception ex2)
						{
							ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ccw(), Resources.Messages.dan(), new object[]
							{
								Resources.Messages.dao(),
								ex2.Message
							});
							throw;
						}
					}
					// This is reached only after the parent existed or was created; a failure
					// above throws before getting here.
					FileSystemHelper.parentDirectoryCreated = true;
				}
				// The leaf is created only when it does not already exist.
				if (!FileSystemHelper.DirectoryExists(LongPath) && !global::g.NativeMethods.CreateDirectory(LongPathNative.ToExtendedPath(LongPath), IntPtr.Zero))
				{
					try
					{
						int lastWin32Error = Marshal.GetLastWin32Error();
						Win32Exception ex3 = new Win32Exception(lastWin32Error);
						ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.dag(), Resources.Messages.dan(), ex3.Message);
						throw ex3;
					}
					catch (Exception ex4)
					{
						ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.dag(), Resources.Messages.dan(), ex4.Message);
						throw;
					}
				}
			}
			else
			{
				// Short paths skip both native steps. Directory.CreateDirectory builds any missing
				// ancestors and does nothing when the directory already exists.
				Directory.CreateDirectory(LongPath);
			}
		}

		internal static void DeleteDirectory(string Name, bool Recursive)
		{
			// This uses the threshold MaxDirectoryPath, not MaxPath. The long-path branch ignores Recursive, and a
			// failure is logged and rethrown.
			if (Name.Length >= global::g.NativeMethods.MaxDirectoryPath)
			{
				if (!global::g.NativeMethods.RemoveDirectory(LongPathNative.ToExtendedPath(Name)))
				{
					try
					{
						int lastWin32Error = Marshal.GetLastWin32Error();
						Win32Exception ex = new Win32Exception(lastWin32Error);
						ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ccw(), Resources.Messages.dam(), ex.Message);
						throw ex;
					}
					catch (Exception ex2)
					{
						ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ccw(), Resources.Messages.dam(), ex2.Message);
						throw;
					}
				}
				return;
			}
			// Short names go to Directory.Delete, which honours Recursive.
			Directory.Delete(Name, Recursive);
		}

		/// <summary>
		/// Counts only immediate entries. Directory.GetFiles and GetDirectories throw for a missing
		/// or unreadable path rather than returning false.
		/// </summary>
		internal static bool IsDirectoryEmpty(string path)
		{
			bool result = false;
			if (Directory.GetFiles(path).LongLength == 0L && Directory.GetDirectories(path).LongLength == 0L)
			{
				result = true;
			}
			return result;
		}

		/// <summary>
		/// Returns path unchanged when it is below MaxPath; otherwise it tries to replace the path
		/// with its short form.
		/// </summary>
		public static string GetFinalPath(string path)
		{
			string result;
			try
			{
				if (path.Length < global::g.NativeMethods.MaxPath)
				{
					return path;
				}
				string extendedPath = Resources.Messages.daf() + path;
				// A call with a null buffer returns the required length, including the terminator.
				// That length is queried again here to size the buffer.
				if (global::g.NativeMethods.GetShortPathName(extendedPath, null, 0) > 0u)
				{
					uint requiredLength = global::g.NativeMethods.GetShortPathName(extendedPath, null, 0);
					char[] buffer = new char[requiredLength];
					global::g.NativeMethods.GetShortPathName(extendedPath, buffer, buffer.Length);
					// Drops the first four characters of the result and cuts at the last '\0'. If
					// no '\0' is found, the whole untrimmed buffer, prefix included, is returned.
					string trimmedPath = new string(buffer).Substring(4);
					int terminatorIndex = trimmedPath.LastIndexOf('\0');
					if (terminatorIndex > -1)
					{
						string finalPath = trimmedPath.Remove(terminatorIndex);
						return finalPath;
					}
					return new string(buffer);
				}
				else
				{
					// Reached when the length query returns 0. The error is logged and the
					// original path is returned below, just as after any exception.
					int lastWin32Error = Marshal.GetLastWin32Error();
					Win32Exception ex = new Win32Exception(lastWin32Error);
					ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ccw(), Resources.Messages.dal(), ex.Message);
				}
			}
			catch (Exception ex2)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ccw(), Resources.Messages.dal(), ex2.Message);
			}
			result = path;
			return result;
		}

		/// <summary>
		/// Round-trips the name through GetShortPathName and GetLongPathName, so the long form
		/// comes back with the casing stored on disk. The first character, which is the drive
		/// letter for a rooted path, is then lowered.
		/// </summary>
		public static string NormalizePathCase(string fileName)
		{
			StringBuilder stringBuilder = new StringBuilder(255);
			global::g.NativeFileMethods.GetShortPathName(fileName, stringBuilder, stringBuilder.Capacity);
			fileName = stringBuilder.ToString();
			uint num = global::g.NativeMethods.GetLongPathName(fileName, stringBuilder, stringBuilder.Capacity);
			// GetLongPathName returns the copied length when the result fits, and the required
			// size when the buffer is too small. A return at or above capacity therefore
			// reallocates and repeats the call; a return of 0 means failure and yields null.
			if (num > 0u && num < stringBuilder.Capacity)
			{
				stringBuilder[0] = char.ToLower(stringBuilder[0]);
				return stringBuilder.ToString(0, (int)num);
			}
			if (num > 0u)
			{
				stringBuilder = new StringBuilder((int)num);
				num = global::g.NativeMethods.GetLongPathName(fileName, stringBuilder, stringBuilder.Capacity);
				stringBuilder[0] = char.ToLower(stringBuilder[0]);
				return stringBuilder.ToString(0, (int)num);
			}
			return null;
		}

		public static string GetFileName(string filePath)
		{
			string result;
			try
			{
				// Takes the text after the last bfd(). When bfd() is absent, LastIndexOf gives -1,
				// the +1 makes it 0, and the whole input comes back. A null input throws, is
				// logged, and null is returned.
				result = filePath.Substring(filePath.LastIndexOf(Resources.Messages.bfd()) + 1);
			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ccw(), Resources.Messages.dal(), ex.Message);
				result = filePath;
			}
			return result;
		}

		/// <summary>
		/// Joins directory, name and extension. Only when that join reaches MaxPath is the
		/// directory shortened with GetShortPathName and the joined result returned. Short joins,
		/// failures and exceptions all return string.Format(DefaultPath, DirectoryName, FileName),
		/// so DefaultPath acts as a format string with {0} and {1}, and FileExtension is not added
		/// there.
		/// </summary>
		internal static string CombinePathParts(string DefaultPath, string DirectoryName, string FileName, string FileExtension)
		{
			try
			{
				string text = DirectoryName + Resources.Messages.bfd() + FileName + FileExtension;
				if (text.Length >= global::g.NativeMethods.MaxPath)
				{
					string extendedPath = LongPathNative.ToExtendedPath(DirectoryName);
					if (global::g.NativeMethods.GetShortPathName(extendedPath, null, 0) > 0u)
					{
						string directoryPath = string.Empty;
						uint requiredLength = global::g.NativeMethods.GetShortPathName(extendedPath, null, 0);
						char[] buffer = new char[requiredLength];
						global::g.NativeMethods.GetShortPathName(extendedPath, buffer, buffer.Length);
						// Same trimming as GetFinalPath: the first four characters are dropped and
						// the text is cut at the last '\0'; without one, the raw buffer is used as
						// the directory.
						string trimmedPath = new string(buffer).Substring(4);
						int terminatorIndex = trimmedPath.LastIndexOf('\0');
						if (terminatorIndex > -1)
						{
							directoryPath = trimmedPath.Remove(terminatorIndex);
							string result = directoryPath + Resources.Messages.bfd() + FileName + FileExtension;
							return result;
						}
						directoryPath = new string(buffer);
						string result2 = directoryPath + Resources.Messages.bfd() + FileName + FileExtension;
						return result2;
					}
					else
					{
						int lastWin32Error = Marshal.GetLastWin32Error();
						Win32Exception ex = new Win32Exception(lastWin32Error);
						ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ccw(), Resources.Messages.dal(), ex.Message);
					}
				}
			}
			catch (Exception ex2)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ccw(), Resources.Messages.dal(), ex2.Message);
			}
			return string.Format(DefaultPath, DirectoryName, FileName);
		}

		public static bool DirectoryExists(string psDirectory)
		{
			bool result = false;
			try
			{
				// At MaxPath or longer, the result is true only when LongPathNative.TryIsDirectory
				// reads the attributes and finds the Directory flag. An exception there is logged,
				// and the check falls back to Directory.Exists.
				if (psDirectory.Length >= global::g.NativeMethods.MaxPath)
				{
					bool flag = LongPathNative.TryIsDirectory(psDirectory, out result);
					result = (flag && result);
					return result;
				}
			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.dag(), Resources.Messages.ғ(), ex.Message);
			}
			return Directory.Exists(psDirectory);
		}

		/// <summary>
		/// Shared by every call of the two-argument EnsureDirectory. Once set to true, it stays
		/// true for the life of the process.
		/// </summary>
		private static bool parentDirectoryCreated = false;
	}
}
