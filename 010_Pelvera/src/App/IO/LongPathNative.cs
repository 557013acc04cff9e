/*
 * Wraps Win32 file calls so they accept paths beyond the usual length limit. GetFullPath resolves
 * a path with GetFullPathName and adds a prefix through AddLongPathPrefix, with one prefix for UNC
 * paths and another for all others. Moving, copying, opening and enumerating directories all
 * resolve their paths this way before calling NativeMethods. Failures read the Win32 error code
 * and turn it into a .NET exception through CreateExceptionForCode. Enumeration results have the
 * prefix removed again by ToRelativePath.
 */
using Microsoft.Win32.SafeHandles;
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;
using ErrorLog = Pelvera.Windows.Application.Logging.ErrorLog;

namespace App.IO
{
	internal static class LongPathNative
	{
		/// <summary>
		/// UNC paths lose their leading separators and get dad(). Every other path gets daf(),
		/// including a relative path, which makes the Uri constructor throw; that exception is
		/// logged.
		/// </summary>
		public static string ToExtendedPath(string path)
		{
			try
			{
				Uri uri = new Uri(path);
				if (uri.IsUnc)
				{
					path = path.TrimStart(g.NativeMethods.UncLeadingSeparators);
					return Resources.Messages.dad() + path;
				}
			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.dag(), Resources.Messages.dak(), ex.Message);
			}
			return Resources.Messages.daf() + path;
		}

		/// <summary>
		/// Resolves both paths and calls MoveFile, so the source is moved to the destination. A
		/// false return throws the exception for the last Win32 error, and errors from either path
		/// use daj() as the parameter name.
		/// </summary>
		public static void EnsureSameFile(string sourcePath, string destinationPath)
		{
			string fullSourcePath = LongPathNative.GetFullPath(sourcePath, Resources.Messages.daj());
			string fullDestinationPath = LongPathNative.GetFullPath(destinationPath, Resources.Messages.daj());
			if (!g.NativeMethods.MoveFile(fullSourcePath, fullDestinationPath))
			{
				throw LongPathNative.CreateLastException();
			}
		}

		public static void CopyFile(string sourcePath, string destinationPath, bool overwrite)
		{
			sourcePath = LongPathNative.GetFullPath(sourcePath, Resources.Messages.daj());
			destinationPath = LongPathNative.GetFullPath(destinationPath, Resources.Messages.daj());
			// overwrite is inverted into the native fail-if-exists flag, so overwrite false makes
			// the copy fail when the destination exists.
			if (!g.NativeMethods.CopyFile(sourcePath, destinationPath, !overwrite))
			{
				throw LongPathNative.CreateLastException();
			}
		}

		public static FileStream OpenFileStream(string path, FileMode mode, FileAccess access, FileShare share, int bufferSize, FileOptions options)
		{
			// A zero bufferSize becomes 1024. The FileStream is asynchronous exactly when options
			// includes FileOptions.Asynchronous, matching how the handle was opened.
			if (bufferSize == 0)
			{
				bufferSize = 1024;
			}
			string fullPath = LongPathNative.GetFullPath(path);
			SafeFileHandle handle = LongPathNative.OpenHandle(fullPath, mode, access, share, options);
			return new FileStream(handle, access, bufferSize, (options & FileOptions.Asynchronous) == FileOptions.Asynchronous);
		}

		private static SafeFileHandle OpenHandle(string path, FileMode mode, FileAccess access, FileShare share, FileOptions options)
		{
			g.NativeMethods.FileAccess fileAccess = LongPathNative.ToNativeAccess(access);
			// share, mode and options are passed as their numeric enum values. An invalid handle
			// throws the exception built from the last Win32 error.
			SafeFileHandle safeFileHandle = g.NativeFileMethods.CreateFile(path, fileAccess, (uint)share, IntPtr.Zero, (uint)mode, (uint)options, IntPtr.Zero);
			if (safeFileHandle.IsInvalid)
			{
				throw LongPathNative.CreateLastException();
			}
			return safeFileHandle;
		}

		/// <summary>
		/// Maps Read, Write and ReadWrite to the generic rights; any other value throws
		/// ArgumentOutOfRangeException.
		/// </summary>
		private static g.NativeMethods.FileAccess ToNativeAccess(FileAccess access)
		{
			FileAccess fileAccess = access;
			if (fileAccess == FileAccess.Read)
			{
				return g.NativeMethods.FileAccess.GenericRead;
			}
			if (fileAccess == FileAccess.Write)
			{
				return g.NativeMethods.FileAccess.GenericWrite;
			}
			if (fileAccess != FileAccess.ReadWrite)
			{
				throw new ArgumentOutOfRangeException(Resources.Messages.dai());
			}
			return g.NativeMethods.FileAccess.GenericRead | g.NativeMethods.FileAccess.GenericWrite;
		}

		/// <summary>
		/// Resolves and checks path before enumerating, so a missing path or a file throws here
		/// with the code from CheckIsDirectory. fileSize can only be non-zero when includeFiles is
		/// set.
		/// </summary>
		public static List<string> EnumerateDirectory(string path, string searchPattern, bool includeDirectories, bool includeFiles, bool includeSystem, out long fileSize)
		{
			string normalizedPattern = LongPathNative.NormalizeSearchPattern(searchPattern);
			string fullPath = LongPathNative.GetFullPath(path);
			FileAttributes fileAttributes;
			int errorCode = LongPathNative.CheckIsDirectory(fullPath, out fileAttributes);
			if (errorCode != 0)
			{
				throw LongPathNative.CreateExceptionForCode(errorCode);
			}
			return LongPathNative.EnumerateEntries(fullPath, normalizedPattern, includeDirectories, includeFiles, includeSystem, out fileSize);
		}

		/// <summary>
		/// Error code 2, which CreateExceptionForCode maps to FileNotFoundException, yields null
		/// instead, and the caller treats that as an empty listing. Every other error throws.
		/// </summary>
		private static g.NativeMethods.NativeFileHandle FindFirst(string path, out g.NativeMethods.FileInformation findData)
		{
			g.NativeMethods.NativeFileHandle handle = g.NativeMethods.FindFirstFile(path, out findData);
			if (handle.IsInvalid)
			{
				int lastWin32Error = Marshal.GetLastWin32Error();
				if (lastWin32Error != 2)
				{
					throw LongPathNative.CreateExceptionForCode(lastWin32Error);
				}
				return null;
			}
			else
			{
				return handle;
			}
		}

		/// <summary>
		/// Walks FindFirstFile and FindNextFile over path combined with the pattern. Entries with
		/// the System attribute are skipped unless includeSystem is set. Directories are added when
		/// includeDirectories is set, except the special names, and files are added when
		/// includeFiles is set, with their sizes summed into fileSize. Each result is relativePath
		/// joined with the entry name.
		/// </summary>
		public static List<string> EnumerateEntries(string path, string searchPattern, bool includeDirectories, bool includeFiles, bool includeSystem, out long fileSize)
		{
			List<string> result = new List<string>();
			string relativePath = LongPathNative.ToRelativePath(path);
			fileSize = 0L;
			g.NativeMethods.FileInformation findData;
			// The using disposes the find handle on every exit, including the early return for
			// null and the throw after the loop.
			using (g.NativeMethods.NativeFileHandle handle = LongPathNative.FindFirst(Path.Combine(path, searchPattern), out findData))
			{
				if (handle == null)
				{
					return result;
				}
				string fileName;
				do
				{
					fileName = findData.cFileName;
					if (includeSystem || (findData.dwFileAttributes & FileAttributes.System) != FileAttributes.System)
					{
						if (LongPathNative.IsDirectoryAttribute(findData.dwFileAttributes))
						{
							if (includeDirectories && !LongPathNative.IsSpecialDirectory(fileName))
							{
								result.Add(Path.Combine(relativePath, fileName));
							}
						}
						else if (includeFiles)
						{
							result.Add(Path.Combine(relativePath, fileName));
							long sizeLow = findData.nFileSizeLow;
							long sizeHigh = findData.nFileSizeHigh;
							// The two size halves are combined into one 64-bit value. With
							// sizeHigh 1 and sizeLow 5, (1 << 32) + 5 gives 4294967301. A negative
							// low half takes the SizeHighMultiplier formula instead.
							if (sizeLow < 0L)
							{
								fileSize += g.NativeMethods.SizeHighMultiplier * sizeHigh + (g.NativeMethods.SizeHighMultiplier + sizeLow);
							}
							else
							{
								fileSize += (sizeHigh << 32) + sizeLow;
							}
						}
					}
				}
				while (g.NativeMethods.FindNextFile(handle, out findData));
				int lastWin32Error = Marshal.GetLastWin32Error();
				// The loop ends when FindNextFile returns false. Only last error 18 counts as a
				// normal end; any other code throws, and the partial list is discarded.
				if (lastWin32Error != 18)
				{
					throw LongPathNative.CreateExceptionForCode(lastWin32Error);
				}
			}
			return result;
		}

		internal static bool IsDirectoryAttribute(FileAttributes attrib)
		{
			return (attrib & FileAttributes.Directory) == FileAttributes.Directory;
		}

		internal static Exception CreateLastException()
		{
			return LongPathNative.CreateLastException(Resources.Messages.bls());
		}

		internal static Exception CreateLastException(string paramName)
		{
			return LongPathNative.CreateExceptionForCode(Marshal.GetLastWin32Error(), paramName);
		}

		internal static Exception CreateExceptionForCode(int errorCode)
		{
			return LongPathNative.CreateExceptionForCode(errorCode, Resources.Messages.bls());
		}

		/// <summary>
		/// Maps the listed Win32 codes to specific exception types. paramName is used only for the
		/// ArgumentException case, and unlisted codes become an IOException carrying the HRESULT
		/// from HResultFromWin32.
		/// </summary>
		internal static Exception CreateExceptionForCode(int errorCode, string paramName)
		{
			string message = LongPathNative.GetErrorMessage(errorCode);
			switch (errorCode)
			{
			case 2:
				return new FileNotFoundException(message);
			case 3:
				return new DirectoryNotFoundException(message);
			case 5:
				return new UnauthorizedAccessException(message);
			case 206:
				return new PathTooLongException(message);
			case 15:
				return new DriveNotFoundException(message);
			case 995:
				return new OperationCanceledException(message);
			case 123:
				return new ArgumentException(message, paramName);
			default:
				return new IOException(message, g.NativeMethods.HResultFromWin32(errorCode));
			}
		}

		private static string GetErrorMessage(int errorCode)
		{
			// The message text is whatever FormatMessage writes into a 512-character buffer. If it
			// writes nothing, the message is empty.
			StringBuilder stringBuilder = new StringBuilder(512);
			g.NativeMethods.FormatMessage(12800, IntPtr.Zero, errorCode, 0, stringBuilder, stringBuilder.Capacity, IntPtr.Zero);
			return stringBuilder.ToString();
		}

		/// <summary>
		/// Returns 0 for a directory and 267 for anything else that exists. When the attribute
		/// query fails, attri is (FileAttributes)(-1), which has every bit set, including
		/// Directory, so the original Win32 error code is kept rather than replaced by 267.
		/// </summary>
		internal static int CheckIsDirectory(string path, out FileAttributes attri)
		{
			int num = LongPathNative.GetFileAttributesOrError(path, out attri);
			if (!LongPathNative.IsDirectoryAttribute(attri))
			{
				num = 267;
			}
			return num;
		}

		internal static int GetFileAttributesOrError(string path, out FileAttributes attributes)
		{
			attributes = g.NativeMethods.GetFileAttributes(path);
			// GetFileAttributes signals failure with all bits set. In that case the last Win32
			// error is returned as the code, and 0 means success.
			if (attributes == (FileAttributes)(-1))
			{
				return Marshal.GetLastWin32Error();
			}
			return 0;
		}

		internal static bool TryIsDirectory(string path, out bool pathIsDir)
		{
			string fullPath;
			// Returns false when the path cannot be resolved or its attributes cannot be read,
			// leaving pathIsDir false. A true return means pathIsDir reflects the Directory flag.
			if (LongPathNative.TryGetFullPath(path, out fullPath) && 0 == LongPathNative.GetFileAttributesOrError(fullPath, out FileAttributes attrib))
			{
				pathIsDir = LongPathNative.IsDirectoryAttribute(attrib);
				return true;
			}
			pathIsDir = false;
			return false;
		}

		private static bool IsSpecialDirectory(string path)
		{
			// Compares the entry name with bkq() and czz(), ignoring case. Directory entries
			// matching either name are never returned by EnumerateEntries.
			return path.Equals(Resources.Messages.bkq(), StringComparison.OrdinalIgnoreCase) || path.Equals(Resources.Messages.czz(), StringComparison.OrdinalIgnoreCase);
		}

		private static string AddLongPathPrefix(string path)
		{
			try
			{
				Uri uri = new Uri(path);
				if (uri.IsUnc)
				{
					path = path.TrimStart(g.NativeMethods.UncLeadingSeparators);
					return Resources.Messages.dad() + path;
				}
			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.dag(), Resources.Messages.dah(), ex.Message);
			}
			return Resources.Messages.daf() + path;
		}

		internal static string NormalizeSearchPattern(string path)
		{
			// Null, empty or bkq() becomes bfi(); any other pattern is passed through unchanged.
			if (string.IsNullOrEmpty(path) || path == Resources.Messages.bkq())
			{
				return Resources.Messages.bfi();
			}
			return path;
		}

		internal static string GetFullPath(string path)
		{
			return LongPathNative.GetFullPath(path, Resources.Messages.bls());
		}

		internal static string ToRelativePath(string path)
		{
			// Reverses the prefix. A path starting with dad() gets bfd() plus the remainder after
			// dae().Length characters. Any other path has daf().Length leading characters removed
			// without a check, so it must carry that prefix.
			if (path.StartsWith(Resources.Messages.dad()))
			{
				return Resources.Messages.bfd() + path.Substring(Resources.Messages.dae().Length);
			}
			return path.Substring(Resources.Messages.daf().Length);
		}

		internal static string GetFullPath(string path, string paramName)
		{
			// Null and empty paths are rejected before the native call, with paramName naming the
			// argument in the exception.
			if (path == null)
			{
				throw new ArgumentNullException(paramName);
			}
			if (path.Length == 0)
			{
				throw new ArgumentException(string.Format(CultureInfo.CurrentCulture, Resources.Messages.dac(), new object[]
				{
					paramName
				}), paramName);
			}
			StringBuilder stringBuilder = new StringBuilder(path.Length + 1);
			uint num = g.NativeMethods.GetFullPathName(path, (uint)stringBuilder.Capacity, stringBuilder, IntPtr.Zero);
			// A return above capacity is the required size, so the buffer is grown and the call
			// repeated with that size.
			if (num > stringBuilder.Capacity)
			{
				stringBuilder.Capacity = (int)num;
				num = g.NativeMethods.GetFullPathName(path, num, stringBuilder, IntPtr.Zero);
			}
			// Zero means failure. Anything over 32000 is treated as code 206, which
			// CreateExceptionForCode maps to PathTooLongException.
			if (num == 0u)
			{
				throw LongPathNative.CreateLastException(paramName);
			}
			if (num > 32000u)
			{
				throw LongPathNative.CreateExceptionForCode(206, paramName);
			}
			return LongPathNative.AddLongPathPrefix(stringBuilder.ToString());
		}

		private static bool TryGetFullPath(string path, out string fullPath)
		{
			// Only ArgumentException, including ArgumentNullException, and PathTooLongException
			// become a false result. Other exceptions from GetFullPath propagate to the caller.
			try
			{
				fullPath = LongPathNative.GetFullPath(path);
				return true;
			}
			catch (ArgumentException)
			{
			}
			catch (PathTooLongException)
			{
			}
			fullPath = null;
			return false;
		}
	}
}
