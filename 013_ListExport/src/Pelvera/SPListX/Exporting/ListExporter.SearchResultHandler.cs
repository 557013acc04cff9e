namespace Pelvera.SPListX.Exporting
{
	using LogAccess;
	using System;
	using System.IO;
	public partial class ListExporter
	{
		internal class SearchResultExporter : w
		{
			/// <summary>
			/// The runner core is held for the whole export and all status fields are written back
			/// to it.
			/// </summary>
			internal SearchResultExporter(ListExporter c)
			{
				tc = c;
			}
			/// <summary>
			///  Exports search result to the destination folder.
			/// </summary>
			/// <param name="fileUrl">Url of the file to be Exported.</param>
			public void ExportSearchResult(String fileUrl)
			{
				#region Variable Declaration

				//Stream objject which is used to create an empty file and set the file to be downloaded.
				Stream objNewFileStream = null;

				BinaryWriter bnyFileStreamW = null;

				#endregion

				try
				{
					try
					{
						// The local target is the file name of the URL inside the folder ia.
						tc.ku = Path.Combine(tc.ia, Path.GetFileName(fileUrl));

						tc.Lrplb();
						tc.lk = "";

						tc.TaskRunnerEventSource.ShowServerBusy(false);

						// Names with no extension are skipped entirely, leaving status untouched
						// apart from the reset above, yet the finally block still runs.
						if (!string.IsNullOrEmpty(Path.GetExtension(tc.ku)))
						{
							tc.kr = bg.aei();
							tc.ks = bg.aej();
							tc.QHQfc = Path.GetDirectoryName(fileUrl);
							tc.kt = fileUrl;
							tc.LoggedObjectPath = fileUrl;
							tc.lf = Path.GetFileName(fileUrl);
							tc.OOkLy = 0;
							tc.lc = bg.aek();
							tc.ld = bg.aek();
							tc.kv = bg.ael();
							tc.MB3y8Z = "";
							tc.ResultNumber = 0;
							tc.ResultRemarks = "";
							tc.kw = "";
							tc.kx = "";
							tc.la = DateTime.Now;
							// handledItemCount and lq count attempts, while lw counts successful downloads.
							tc.handledItemCount++;
							tc.lq++;

							// creating empty file
							objNewFileStream = a.k.dd(tc.ku, FileMode.Create);
							bnyFileStreamW = new BinaryWriter(objNewFileStream);

							// creating a file in the destination path using the current page Url.
							tc.hv.__n994f8a1ecc3c21292511c4ff().XnRYTZ(fileUrl, bnyFileStreamW);

							// set download status 
							tc.kx = bg.aem();

							tc.lw++;
							tc.ResultNumber = 1;
							tc.rb();
							tc.AddOrUpdateItemRow(tc.LoggedObjectPath, tc.ku, 1d, 1d, 0d, 0d);

							// The size of the written file feeds the limit tracker before the
							// result is chosen.
							__na4e095aa78f13ad9dfa25156.__nb572e6d50f507556cf64d7e2.U8RgD((double)a.k.df(tc.ku));

							__na4e095aa78f13ad9dfa25156.__ne6f69c6e598b9249d3fb4eca.__n7c6805c69d6f2747d1d935f8();
							__na4e095aa78f13ad9dfa25156.__ne6f69c6e598b9249d3fb4eca.__nf02b3a0fc59f4ae3d5e1dd83(tc.gc, tc.taskMode, (double)a.k.df(tc.ku), 1d, tc.hw.__n48427b9fcbd9ec5c6fe2d22f());
							__na4e095aa78f13ad9dfa25156.__ne6f69c6e598b9249d3fb4eca.Persist();
							// Order matters: a stopped run outranks cancellation, which outranks
							// an exhausted evaluation limit.
							if (!tc.bqm)
							{
								tc.mh = ListExporter.ExportResult.CouldntContinue;
							}
							else if (tc.bqn)
							{
								tc.mh = ListExporter.ExportResult.InCompleteByCancellation;
							}
							else if (!__na4e095aa78f13ad9dfa25156.__nb572e6d50f507556cf64d7e2.xc3OUZ())
							{
								tc.mh = ListExporter.ExportResult.InCompleteByEvalLimit;
							}
							else
							{
								tc.mh = ListExporter.ExportResult.Complete;
							}
						}
					}
					catch (Exception caught)
					{
						// write into log file.
						tc.ResultNumber = -7;
						tc.OOkLy = 0;
						tc.kx = bg.adh();
						tc.rb();
						tc.AddOrUpdateItemRow(fileUrl, tc.ku, 0d, 0d, 0d, 0d);
						ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.aen(), bg.aeo(), caught.Message);
					}
				}
				finally
				{
					if (null != bnyFileStreamW)
					{
						bnyFileStreamW.Close();
					}
					else if (null != objNewFileStream)
					{
						objNewFileStream.Close();
					}
					if (null != tc.YPqf0Z)
					{
						tc.PublishProgress();
					}
					// A finished run reports aep when failedCount is above zero and aeq otherwise.
					if ((ListExporter.ExportResult.Complete == tc.mh) || (ListExporter.ExportResult.CompletedWithFailures == tc.mh))
					{
						if (tc.failedCount > 0)
						{
							tc.kx = bg.aep();
						}
						else
						{
							tc.kx = bg.aeq();
						}
					}
					else if (tc.mh == ListExporter.ExportResult.CouldntContinue)
					{
						tc.kx = bg.aep();
					}
					else if (tc.mh == ListExporter.ExportResult.InCompleteByEvalLimit)
					{
						tc.kx = bg.aer();
					}
					else if (tc.mh == ListExporter.ExportResult.InCompleteByCancellation)
					{
						tc.kx = bg.aes();
					}
					// Progress is forced to 100 so the display completes whatever the result.
					tc.currentStepPercent = 100;
					tc.Lrplb();
					tc.ri();
					tc.rj();
				}
			}
		}
	}
}
