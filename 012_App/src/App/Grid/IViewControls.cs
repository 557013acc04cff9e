/*
 * Builds view contracts in layers: IPageView gives a page's name, description, load flag and view
 * objects, IPageFrame adds banner and footer text, and IViewControls adds control objects.
 */
using System;

namespace App.Grid
{
	public interface IViewControls : IPageFrame, IPageView
	{
		/// <summary>
		/// Each control is typed as Object, so callers must cast it to the concrete control type
		/// they expect.
		/// </summary>
		Object FilterControl { get;}
		Object ErrorControl {get;}
		Object WarningControl{get;}
		Object IgnoredControl{get;}
		Object SuccessControl{get;}
		Object StatusControl{get;}
		Object GroupByControl{get;}
		Object ShowResolutionTipControl{get;}
		Object ResolutionTipBrowserControl{get;}
	}

	public interface IPageFrame : IPageView
	{
		String BannerText { get; set; }
		String FooterText {get; set;}
	}

	/// <summary>
	/// Gets the interface for the views.
	/// </summary>
	public interface IPageView
	{
		String PageViewName {get;}
		String Description {get; set;}
		Boolean IsLoaded {get;set;}
		Object View { get;}
		Object ContentView {get;}
		Object ContentTreeView {get;set;}
	}
}
