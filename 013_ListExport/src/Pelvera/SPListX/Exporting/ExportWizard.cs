/*
 * Collects metadata about documents, list items and folders from a remote site into the wizard's
 * shared fields, and builds and runs search queries against that site's search service.
 * GetSearchServiceType opens a connection and records the service type, managed properties and
 * scopes. BuildSearchQuery then hands off to the OSS or FAST builder, which fills the shared query
 * builder. GetSearchResults reads that query, the connection and the recorded type, sends the
 * search request and derives the row and page counts. Most methods catch their own exceptions and
 * write them to the error log, so callers only see whatever state the fields were left in.
 */
namespace Pelvera.SPListX.Exporting
{
    using System;
    using System.Text;
    using Pelvera.SharePoint.Remoting;
    using Pelvera.SharePoint.Remoting.RequestManagement;
    using Pelvera.SharePoint.Remoting.Search;
    using Pelvera.SPListX.Exporting.Model;

    public partial class ExportWizard : g, IMetadataTracker, __na963f81adc3205f5338c655e.C0mct
    {
        #region Private_Methods

        /// <summary>
        /// Updates the document metadata.
        /// </summary>
        /// <param name="listMetadataDocument">The list metadata document.</param>
        private void UpdateDocumentMetadata(RemoteSiteModel.DocumentRecord listMetadataDocument)
        {
            // The fields reset here fall back to empty strings and the current time, so a missing
            // object or an early exception does not carry values over from the previous record.
            // fileSize, listTitle, relativePath and parentRelativeUrl are not reset, so they keep
            // earlier values when this record stops short of them.
            fileExtension = string.Empty;
            createdDate = System.DateTime.Now;
            modifiedDate = System.DateTime.Now;
            createdByLogin = string.Empty;
            modifiedByLogin = string.Empty;
            createdByName = string.Empty;
            listTemplateId = string.Empty;
            listBaseType = string.Empty;
            modifiedByName = string.Empty;
            fileTitle = string.Empty;
            try
            {
                // When the object does not exist, only the reset values remain and nothing is
                // logged.
                if (listMetadataDocument.ObjectExists())
                {
                    createdDate = listMetadataDocument.GetTimeCreated();
                    modifiedDate = listMetadataDocument.GetTimeModified();
                    // fileName is not reset at the top, so a later throw leaves it with an
                    // earlier value.
                    fileName = listMetadataDocument.RpBinZ();
                    // Only the last dot splits the name. For example "report.v2.docx" gives the
                    // extension "docx" and the title "report.v2". A name with no dot leaves the
                    // extension and fileTitle empty.
                    int idx = fileName.LastIndexOf('.');
                    if (idx > -1)
                    {
                        // The substring starts one past the dot and runs to the end. A trailing
                        // dot, as in "notes.", gives an empty extension and the title "notes".
                        fileExtension = fileName.Substring(idx + 1,
                                              fileName.Length - (idx + 1));
                        // Remove(idx) drops the dot and everything after it.
                        fileTitle = fileName.Remove(idx);
                    }

                    createdByName = listMetadataDocument.__na9ab47c819acd40444456dc7();
                    modifiedByName = listMetadataDocument.__n4c7869d08b6753c8fb8f4e0c();
                    fileSize = listMetadataDocument.GetObjectSize();
                    // The list title, template id and base type all come from the document's
                    // parent list, and the two ids are stored as strings.
                    listTitle = listMetadataDocument.GetList().BYp5WZ();
                    listTemplateId =
                        listMetadataDocument.GetList().GetListTemplateId().ToString();
                    listBaseType =
                        listMetadataDocument.GetList().__n44743630dc4ac83e8f128480().ToString();
                    // The list's full URL is cut from the front by length only, with no check of
                    // the prefix text. For example, a list at "/site/Docs" and a document at
                    // "/site/Docs/a/b.txt" give "/a/b.txt". If the list URL is longer than the
                    // document URL, Remove throws and the catch below handles it.
                    relativePath =
                        listMetadataDocument.GetFullUrl().Remove(0,
                                                             listMetadataDocument.GetList().
                                                                 GetFullUrl().
                                                                 Length);
                    parentRelativeUrl = listMetadataDocument.__nd8854e557838932bfe799d76().RelativeUrl;

                    // When the creator value contains the separator returned by b.ar.μ(), only the
                    // text after its first occurrence is kept as the login. Otherwise the whole
                    // value is used.
                    if (listMetadataDocument.nQbPw().Contains(b.ar.μ()))
                    {
                        createdByLogin = listMetadataDocument.nQbPw().Substring(listMetadataDocument.nQbPw().IndexOf(b.ar.μ()) + 1);
                    }
                    else
                    {
                        createdByLogin = listMetadataDocument.nQbPw();
                    }

                    // The last modifier is handled the same way: the text after the first
                    // separator, or the whole value if there is none.
                    if(listMetadataDocument.GetLastModifiedBy().Contains(b.ar.μ()))
                    {
                        modifiedByLogin = listMetadataDocument.GetLastModifiedBy().Substring(listMetadataDocument.GetLastModifiedBy().IndexOf(b.ar.μ()) + 1);
                    }
                    else
                    {
                        modifiedByLogin = listMetadataDocument.GetLastModifiedBy();
                    }
                }
            } catch (System.Exception listMetadataCollectionError)
            {
                // A failure is logged with its message and the method returns normally. Fields
                // assigned before the failure keep their new values and the rest keep the reset
                // values.
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.ν(),
                                  b.ar.π(),
                                  listMetadataCollectionError.Message);
            }
        }

        /// <summary>
        /// Updates the list item metadata.
        /// </summary>
        /// <param name="listMetadataDocument">The list metadata document.</param>
        private void UpdateListItemMetadata(RemoteSiteModel.ExportItem listMetadataDocument)
        {
            // This is the same reset as for documents, except that listTemplateId and listBaseType
            // are not cleared. They keep earlier values when the item does not exist or fails
            // before they are set.
            fileExtension = string.Empty;
            createdDate = System.DateTime.Now;
            modifiedDate = System.DateTime.Now;
            createdByLogin = string.Empty;
            modifiedByLogin = string.Empty;
            createdByName = string.Empty;
            fileTitle = string.Empty;
            modifiedByName = string.Empty;
            try
            {
                if (listMetadataDocument.ObjectExists())
                {
                    createdDate = listMetadataDocument.GetTimeCreated();
                    modifiedDate = listMetadataDocument.GetTimeModified();
                    // The file name comes from GetListItemFileName rather than from the item
                    // itself. fileTitle is never derived here and stays empty.
                    fileName = GetListItemFileName(listMetadataDocument);
                    // The extension is the text after the last dot, worked out the same way as in
                    // UpdateDocumentMetadata.
                    fileExtension = fileName.Substring(fileName.LastIndexOf('.') + 1,
                                              fileName.Length - (fileName.LastIndexOf('.') + 1));
                    createdByName = listMetadataDocument.__na9ab47c819acd40444456dc7();
                    modifiedByName = listMetadataDocument.__n4c7869d08b6753c8fb8f4e0c();
                    listTitle = listMetadataDocument.GetList().BYp5WZ();
                    listTemplateId = listMetadataDocument.GetList().GetListTemplateId().ToString();
                    listBaseType = listMetadataDocument.GetList().__n44743630dc4ac83e8f128480().ToString();
                    // As for documents, relativePath is the item URL with the list URL's length
                    // cut from the front.
                    relativePath = listMetadataDocument.GetFullUrl().Remove(0, listMetadataDocument.GetList().GetFullUrl().Length);
                    parentRelativeUrl = listMetadataDocument.__nd8854e557838932bfe799d76().RelativeUrl;

                        // The login keeps only the text after the first b.ar.μ() separator, or the
                        // whole value when that separator is absent.
                        if (listMetadataDocument.nQbPw().Contains(b.ar.μ()))
                        {
                            createdByLogin = listMetadataDocument.nQbPw().Substring(listMetadataDocument.nQbPw().IndexOf(b.ar.μ()) + 1);
                        }
                        else
                        {
                            createdByLogin = listMetadataDocument.nQbPw();
                        }

                        if (listMetadataDocument.GetLastModifiedBy().Contains(b.ar.μ()))
                        {
                            modifiedByLogin = listMetadataDocument.GetLastModifiedBy().Substring(listMetadataDocument.GetLastModifiedBy().IndexOf(b.ar.μ()) + 1);
                        }
                        else
                        {
                            modifiedByLogin = listMetadataDocument.GetLastModifiedBy();
                        }
                }
            } catch (System.Exception listItemsCollectionError)
            {
                // Failures are logged under a different message key from the document path and are
                // otherwise swallowed.
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.ν(),
                                  b.ar.ο(),
                                  listItemsCollectionError.Message);
            }
        }

        /// <summary>
        /// Gets the length.
        /// </summary>
        /// <param name="siteName">Name of the site.</param>
        /// <returns>Length Count</returns>
        int GetPathDepth(string siteName)
        {
            // A null path gives a depth of 1.
            int howmany = 1;
                         
            if (siteName != null)
            {
                // The result is the number of '/' characters. For example, "/f1/f2" splits into
                // "", "f1" and "f2", giving 2. An empty string or a path with no slash gives 0.
                var name = siteName.Split('/');
                howmany = name.Length - 1;
            }

            return howmany;
        }

        /// <summary>
        /// Updates the site metadata.
        /// </summary>
        /// <param name="sites">The sites.</param>
        private void UpdateSiteMetadata(RemoteSiteModel.LibraryFolder sites)
        {
            // Only these site fields are reset. siteCreatedByLogin, siteModifiedByLogin,
            // siteRelativePath, siteRelativeUrl and siteDepth keep their earlier values if a call
            // below throws first.
            fileExtension = "";
            siteCreatedDate = System.DateTime.Now;
            siteModifiedDate = System.DateTime.Now;
            siteCreatedByName = string.Empty;
            siteTitle = string.Empty;
            siteModifiedByName = string.Empty;
            try
            {
                // Unlike the document and item paths, there is no existence check, so failing
                // calls on the folder go straight to the catch.
                siteTitle = sites.RpBinZ();
                siteCreatedDate = sites.GetTimeCreated();
                siteModifiedDate = sites.GetTimeModified();
                siteCreatedByName = sites.__na9ab47c819acd40444456dc7();
                siteModifiedByName = sites.__n4c7869d08b6753c8fb8f4e0c();
                // The folder's path under its list is its full URL minus the list URL's length.
                // For example, "/site/Docs/f1/f2" under "/site/Docs" gives "/f1/f2".
                siteRelativePath = sites.GetFullUrl().Remove(0,
                                                           sites.GetList().GetFullUrl()
                                                                .Length);
                siteRelativeUrl = sites.RelativeUrl;
                // relativePath here takes the parent's relative URL, while parentRelativeUrl takes
                // the list's server-relative path. The document and item methods fill these two
                // fields differently.
                relativePath = sites.__nd8854e557838932bfe799d76().RelativeUrl;
                listTitle = sites.GetList().BYp5WZ();
                parentRelativeUrl = sites.GetList().GetServerRelativePath();
                // The depth is counted from siteRelativePath. For example, "/f1/f2" gives 2.
                siteDepth = GetPathDepth(siteRelativePath);

                if (sites.nQbPw().Contains(b.ar.μ()))
                {
                    siteCreatedByLogin = sites.nQbPw().Substring(sites.nQbPw().IndexOf(b.ar.μ()) + 1);
                }
                else
                {
                    siteCreatedByLogin = sites.nQbPw();
                }

                if (sites.GetLastModifiedBy().Contains(b.ar.μ()))
                {
                    siteModifiedByLogin = sites.GetLastModifiedBy().Substring(sites.GetLastModifiedBy().IndexOf(b.ar.μ()) + 1);
                }
                else
                {
                    siteModifiedByLogin = sites.GetLastModifiedBy();
                }
            } catch (System.Exception siteCollectionError)
            {
               // Logged and swallowed, with the partly updated site fields left as they are.
               LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.ν(),
                                 b.ar.ξ(),
                                 siteCollectionError.Message);
            }
        }

        /// <summary>
        /// Gets the search service details.
        /// </summary>
        /// <param name="siteUrl">The site URL.</param>
        /// <returns>Search Service Type</returns>
        private SearchServiceType GetSearchServiceType(string siteUrl)
        {
            try
            {
                //// Getting the service from server
                sapWrapper = new RemoteConnection.WebConnection(serverName, GetPassword(), allScopes.SourceSite.Provider, connectionOptions);
                string siteError = string.Empty;
                // ConnectToWeb reports problems through the ref string. Only the null check below
                // decides whether any search state is recorded.
                siteConnection = sapWrapper.ConnectToWeb(siteUrl, ref siteError);

                if (siteConnection != null)
                {
                    // Search details are gathered only for server families comparing at or above
                    // SP2010. Families below it other than None set nothing.
                    if (siteConnection.GetObjectVersion().GetServerFamily() >= SPVersionFamily.SP2010)
                    {
                        //// Getting the search service
                        searchService = siteConnection.GetSearchService();
                        if (searchService != null)
                        {
                            // Only the OSS branch caches managed properties and scopes, which
                            // GetRefiners and ValidateSearchScope read later. The FAST branch
                            // records the type alone.
                            if (searchService.__ne4e49f9f48beede450bd055a() == SearchServiceType.OSSSearch)
                            {
                                urlString = SearchServiceType.OSSSearch;
                                managedProperties = searchService.__n7ed5691269936f9d224384a6();
                                searchScopes = searchService.GetScopes();
                            }
                            else if (searchService.__ne4e49f9f48beede450bd055a() == SearchServiceType.FASTSearch)
                            {
                                urlString = SearchServiceType.FASTSearch;
                            }
                            else
                            {
                                // For any other service type, urlString is left unchanged and the
                                // service's own error message is stored.
                                searchStatusMessage = searchService.ServiceErrorMessage;
                            }
                        }
                    }
                    else if (siteConnection.GetObjectVersion().GetServerFamily() == SPVersionFamily.None)
                    {
                        // A server family of None sets error code -900 along with a message and
                        // details.
                        errorCode = -900; 
                        errorMessage = b.ar.θ();
                        errorDetails = b.ar.ι();
                    }
                }
            } catch (System.Exception searchServiceError)
            {
                // An exception sets error code -500, stores the exception message as details, and
                // sets a status message before logging.
                errorDetails = searchServiceError.Message;
                errorCode = -500;
                searchStatusMessage = b.ar.κ();
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.Λ(),
                                  b.ar.λ(),
                                  searchServiceError.Message);
            }

            // The method returns the field urlString rather than a local. A call that sets nothing
            // therefore returns whatever type an earlier call stored.
            return urlString;
        }

        /// <summary>
        /// Gets the search rule.
        /// </summary>
        /// <param name="searchRule">The search rule.</param>
        /// <param name="siteUrl">The site URL.</param>
        private void BuildSearchQuery(SearchRuleSettings searchRule, string siteUrl)
        {
            try
            {
                // searchSiteUrl is stored whatever type comes back, and GetSearchResults later
                // uses it to limit results to this site.
                SearchServiceType serviceType = GetSearchServiceType(siteUrl);
                searchSiteUrl = siteUrl;
                // For a type that is neither OSS nor FAST, no builder runs and query keeps its
                // previous contents.
                if (serviceType == SearchServiceType.OSSSearch)
                {
                    BuildOssQuery(searchRule, siteUrl);
                }
                else if (serviceType == SearchServiceType.FASTSearch)
                {
                    BuildFastQuery(searchRule, siteUrl);
                }
            } catch (System.Exception fastSearchError)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.Λ(),
                                  b.ar.η(),
                                  fastSearchError.Message);
            }
        }

        /// <summary>
        /// Constructs the fast query.
        /// </summary>
        /// <param name="searchRule">The search rule.</param>
        /// <param name="siteUrl">The site URL.</param>
        private void BuildFastQuery(SearchRuleSettings searchRule, string siteUrl)
        {
            // The FAST query is rebuilt from scratch. Each non-empty keyword field is appended
            // raw, followed by the b.ar.Π() text, in this fixed order: all, any, exact, none.
            query = new StringBuilder();
            try
            {
                // When KeywordSearch is off, the query stays empty. GetSearchResults then sets a
                // status message instead of sending a FAST request.
                if (searchRule.KeywordSearch)
                {
                    if (!string.IsNullOrEmpty(searchRule.AllKeywords))
                    {
                        query.Append(searchRule.AllKeywords + b.ar.Π());
                    }

                    if (!string.IsNullOrEmpty(searchRule.AnyKeyword))
                    {
                        query.Append(searchRule.AnyKeyword + b.ar.Π());
                    }

                    if (!string.IsNullOrEmpty(searchRule.ExactPhrase))
                    {
                        query.Append(searchRule.ExactPhrase + b.ar.Π());
                    }

                    if (!string.IsNullOrEmpty(searchRule.NoneOfTheseWords))
                    {
                        query.Append(searchRule.NoneOfTheseWords + b.ar.Π());
                    }
                }
            } catch (System.Exception whileConstructingNativeQueryError)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.Λ(),
                                  b.ar.ζ(),
                                  whileConstructingNativeQueryError.Message);
            }
        }

        /// <summary>
        /// Constructs the OSS query.
        /// </summary>
        /// <param name="searchRule">The search rule.</param>
        /// <param name="siteUrl">The site URL.</param>
        private void BuildOssQuery(SearchRuleSettings searchRule, string siteUrl)
        {
            // The OSS query is rebuilt from scratch. Each clause is preceded by the b.ar.Ω()
            // joiner only when the builder already holds text, so the first clause never gets one.
            query = new StringBuilder();
            try
            {
                //// Construction of KeyWord
                if (!string.IsNullOrEmpty(searchRule.AllKeywords))
                {
                    if (!string.IsNullOrEmpty(query.ToString()))
                    {
                        query.Append(b.ar.Ω());
                    }

                    // The all-keywords value is quoted with FilterQuoter.Quotes between the Ϊ
                    // prefix and the Ϋ closing text.
                    query.Append(b.ar.Ϊ() +
                                 TextUtilities.FilterQuoter.Quotes(searchRule.AllKeywords) + b.ar.Ϋ());
                }

                if (!string.IsNullOrEmpty(searchRule.ExactPhrase))
                {
                    if (!string.IsNullOrEmpty(query.ToString()))
                    {
                        query.Append(b.ar.Ω());
                    }

                    // The exact phrase passes through sfiqp before it is quoted.
                    query.Append(b.ar.ά() +
                             TextUtilities.FilterQuoter.Quotes(TextUtilities.FilterQuoter.sfiqp(searchRule.ExactPhrase)) + b.ar.Ϋ());
                }

                // Unlike the other fields, this one is checked with IsNullOrWhiteSpace, so a value
                // made only of spaces adds nothing.
                if (!string.IsNullOrWhiteSpace(searchRule.AnyKeyword))
                {
                    string anyKeyword = searchRule.AnyKeyword;
                    // The prefix depends on whether earlier clauses exist: έ when the query has
                    // text, otherwise Π.
                    string searchQuery = (query.Length > 0) ? b.ar.έ() : b.ar.Π();
					
					// A value containing the Π text is split on spaces with empty entries dropped.
					// For example, "a  b" gives two keywords.
					if (anyKeyword.Contains(b.ar.Π()))
                    {
                        string[] keywords = anyKeyword.Split(new char[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
                        int count = keywords.Length;

                        if (count == 1)
                        {
                            // A single keyword after the split is formatted just like an unsplit
                            // value.
                            query.AppendFormat(b.ar.ή(), searchQuery, keywords[0]);
                        }
                        else if (count > 1)
                        {
                            // Several keywords are wrapped in a group that opens with ί and closes
                            // with Ϋ. Every keyword after the first is preceded by ΰ. For example,
                            // three keywords give the opening, k0, ΰk1, ΰk2 and the closing.
                            query.AppendFormat(b.ar.ί(), searchQuery);
                            for (int j = 0; j <= count - 1; j++)
                            {
                                query.AppendFormat(b.ar.ή(), (j > 0) ? b.ar.ΰ() : string.Empty,
                                    keywords[j]);
                            }

                            query.Append(b.ar.Ϋ());
                        }
                    }
                    else
                    {
                        // Without the Π text, the whole value is formatted as one term with the
                        // chosen prefix.
                        query.AppendFormat(b.ar.ή(), searchQuery, anyKeyword);
                    }
                }

                if (!string.IsNullOrEmpty(searchRule.NoneOfTheseWords))
                {
                    if (!string.IsNullOrEmpty(query.ToString()))
                    {
                        query.Append(b.ar.Ω());
                    }

                    // Excluded words are quoted and placed between the α prefix and the Ϋ closing
                    // text.
                    query.Append(b.ar.α() +
                                 TextUtilities.FilterQuoter.Quotes(searchRule.NoneOfTheseWords) + b.ar.Ϋ());
                }

                //// Construction of Refine by site property and DocumentType
                if (searchRule.SearchRules.Count > 0)
                {
                    // GetRefiners clears refinerErrorMessage and then may set it again. When it
                    // reports an error, the joiner is skipped, but whatever refiner text it built
                    // is still appended.
                    string propertyType = GetRefiners(searchRule);
                    if (!string.IsNullOrEmpty(query.ToString()) && string.IsNullOrEmpty(refinerErrorMessage))
                    {
                        query.Append(b.ar.Ω());
                    }

                    query.Append(propertyType);
                }

                //// Construction of Scope
                if (!string.IsNullOrEmpty(searchRule.scope) && ValidateSearchScope())
                {
                    query.Append(b.ar.β() + TextUtilities.FilterQuoter.sfiqp(b.ar.γ()) +
                                 b.ar.δ() + TextUtilities.FilterQuoter.Quotes(selectedScope) +
                                 b.ar.Ϋ());
                }
            } catch (System.Exception whileConstructingQueryError)
            {
                // Construction errors are logged, and query keeps whatever was appended before the
                // failure.
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.vl(),
                                  b.ar.ε(),
                                  whileConstructingQueryError.Message);
            }
        }

        /// <summary>
        /// Validates the search scope.
        /// </summary>
        /// <returns>Validation Status</returns>
        private bool ValidateSearchScope()
        {
            // Scope names are compared case-insensitively with the invariant culture. The loop
            // does not break, so when several scopes match, the last one wins. selectedScope takes
            // the server's casing.
            bool scopeFound = false;
            try
            {
                foreach (__nb4d7df16034c50d179745818.__n60c1ef974dd1354a77bbc029 searchScope in searchScopes)
                {
                    if (string.Compare(searchScope.GetDisplayName(), allScopes.SearchRuleSettings.scope,
                                       StringComparison.InvariantCultureIgnoreCase) == 0)
                    {
                        selectedScope = searchScope.GetDisplayName();
                        scopeFound = true;
                    }
                }

                if (!scopeFound)
                {
                    // The not-found message replaces any error GetRefiners set earlier, because
                    // BuildOssQuery calls this method after building the refiners.
                    refinerErrorMessage = b.ar.Φ() + allScopes.SearchRuleSettings.scope + b.ar.Χ();
                }
            } catch (System.Exception searchScopeError)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.vl(),
                                  b.ar.Ψ(),
                                  searchScopeError.Message);
            }

            // If searchScopes is null, the foreach throws, the error is logged and false is
            // returned.
            return scopeFound;
        }

        /// <summary>
        /// Get the refiners.
        /// </summary>
        /// <param name="searchRule">The search rule.</param>
        /// <returns>Refiner Collection</returns>
        private string GetRefiners(SearchRuleSettings searchRule)
        {
            // The message is cleared so that only errors from this call remain. If several rules
            // fail, the last one to fail sets the final message.
            refinerErrorMessage = "";
            System.Text.StringBuilder refiners = new System.Text.StringBuilder();
            try
            {
                // The flag is set before each rule, so every unmatched rule reports "not found".
                bool propertyType = true;

                foreach (ExportRules searchRuleItem in searchRule.SearchRules)
                {
                    propertyType = true;
                    // A rule with SubRules must name a managed property, matched by display name
                    // ignoring case, before it is used. A rule without SubRules is appended
                    // unconditionally.
                    if (searchRuleItem.SubRules != null)
                    {
                        foreach (__nb4d7df16034c50d179745818.lG8WY managedProperty in managedProperties)
                        {
                            if (string.Compare(managedProperty.__n313a0c4f1a3f0045bf215c1c(),
                                               searchRuleItem.SubRules.DisplayName,
                                               StringComparison.InvariantCultureIgnoreCase) == 0)
                            {
                                // A matching name was found, so the not-found message below is
                                // skipped even if the type check fails.
                                propertyType = false;
                                // The rule's InternalRule text is appended, followed by Π, only
                                // when the types match.
                                if (IsMatchingPropertyType(searchRuleItem.SubRules.Type,
                                           managedProperty.GetFieldTypeName()))
                                {
                                    refiners.Append(searchRuleItem.InternalRule +
                                                    b.ar.Π());
                                }
                                else
                                {
                                    // On a type mismatch the rule is left out and the mismatch
                                    // message is set.
                                    refinerErrorMessage = b.ar.Ρ();
                                }

                                // The search stops at the first property with a matching name.
                                break;
                            }
                        }

                        if (propertyType)
                        {
                            refinerErrorMessage = b.ar.Σ() +
                                    searchRuleItem.SubRules.DisplayName + b.ar.Τ();
                        }
                    }
                    else
                    {
                        refiners.Append(searchRuleItem.InternalRule + b.ar.Π());
                    }
                }
            } catch (System.Exception metadataPropertiesCollectionError)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.Ξ(),
                                  b.ar.Υ(),
                                  metadataPropertiesCollectionError.Message);
            }

            // The refiners gathered so far are returned even after an exception.
            return refiners.ToString();
        }

        /// <summary>
        /// Gets the search result type.
        /// </summary>
        /// <returns>Search Result Type</returns>
        private SearchResultType GetSearchResultType()
        {
            // Any unmapped value, or an exception during the switch, returns _None.
            SearchResultType searchResultType = SearchResultType._None;
            try
            {
                // Each settings value maps to a search result type by name. AllDocuments maps to
                // AllDocumentSiteContent and DataConnectionLibrary maps to DataConnectionList.
                switch (allScopes.SearchRuleSettings.SearchResultsType)
                {
                    case SearchRuleSettings.SearchResultType.AllDocuments:
                        searchResultType = SearchResultType.AllDocumentSiteContent;
                        break;
                    case SearchRuleSettings.SearchResultType.Announcements:
                        searchResultType = SearchResultType.Announcements;
                        break;
                    case SearchRuleSettings.SearchResultType.Contacts:
                        searchResultType = SearchResultType.Contacts;
                        break;
                    case SearchRuleSettings.SearchResultType.DataConnectionLibrary:
                        searchResultType = SearchResultType.DataConnectionList;
                        break;
                    case SearchRuleSettings.SearchResultType.DiscussionBoard:
                        searchResultType = SearchResultType.DiscussionBoard;
                        break;
                    case SearchRuleSettings.SearchResultType.DocumentLibrary:
                        searchResultType = SearchResultType.DocumentLibrary;
                        break;
                    case SearchRuleSettings.SearchResultType.Events:
                        searchResultType = SearchResultType.Events;
                        break;
                    case SearchRuleSettings.SearchResultType.ExcelDocuments:
                        searchResultType = SearchResultType.ExcelDocuments;
                        break;
                    case SearchRuleSettings.SearchResultType.FormLibrary:
                        searchResultType = SearchResultType.FormLibrary;
                        break;
                    case SearchRuleSettings.SearchResultType.GenericList:
                        searchResultType = SearchResultType.GenericList;
                        break;
                    case SearchRuleSettings.SearchResultType.Issues:
                        searchResultType = SearchResultType.Issues;
                        break;
                    case SearchRuleSettings.SearchResultType.KPIList:
                        searchResultType = SearchResultType.KPIList;
                        break;
                    case SearchRuleSettings.SearchResultType.Links:
                        searchResultType = SearchResultType.Links;
                        break;
                    case SearchRuleSettings.SearchResultType.PictureLibrary:
                        searchResultType = SearchResultType.PictureLibrary;
                        break;
                    case SearchRuleSettings.SearchResultType.PowerPointPresentation:
                        searchResultType = SearchResultType.PowerPointPresentation;
                        break;
                    case SearchRuleSettings.SearchResultType.ProjectTasks:
                        searchResultType = SearchResultType.ProjectTasks;
                        break;
                    case SearchRuleSettings.SearchResultType.Report:
                        searchResultType = SearchResultType.Report;
                        break;
                    case SearchRuleSettings.SearchResultType.Survey:
                        searchResultType = SearchResultType.Report;
                        break;
                    case SearchRuleSettings.SearchResultType.Tasks:
                        searchResultType = SearchResultType.Tasks;
                        break;
                    case SearchRuleSettings.SearchResultType.WikiPageLibrary:
                        searchResultType = SearchResultType.WikiPageLibrary;
                        break;
                    case SearchRuleSettings.SearchResultType.WordDocuments:
                        searchResultType = SearchResultType.WordDocuments;
                        break;
                    default:
                        searchResultType = SearchResultType._None;
                        break;
                }
            } catch (System.Exception searchResultTypeError)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.Ξ(),
                                  b.ar.Ο(),
                                  searchResultTypeError.Message);
            }

            return searchResultType;
        }

        /// <summary>
        /// Gets the search results.
        /// </summary>
        /// <param name="rowLimit">The row limit.</param>
        /// <param name="pageIndex">The page index.</param>
        private void GetSearchResults(long rowLimit, long pageIndex)
        {
            // This local holds the final query text, which is the built query plus any site or
            // item restrictions added below.
            string qurey = string.Empty;
            try
            {
                // Progress and a status event go out before any search, and earlier results are
                // cleared through ClearSearchResults.
                progress = b.ar.Β();
                TaskRunnerEventSource.OnTaskRunnerStatusUpdate(b.ar.Γ(), __nebf03ec72cfba04d3cdb36ea.japLs(-734619677), __nebf03ec72cfba04d3cdb36ea.japLs(-531628), 0, 0);
                ClearSearchResults();
                // With no connection from GetSearchServiceType, nothing happens after the
                // clearing.
                if (siteConnection != null)
                {
                    // Get the search results from OSS search
                    if (urlString == SearchServiceType.OSSSearch)
                    {
                        __nb4d7df16034c50d179745818.ISearchQuery ossQuery = new __nb4d7df16034c50d179745818.__n1e4b572e26f5558513a053f3(siteConnection, siteConnection.GetSearchService());
                        // The caller's rowLimit is passed through as given.
                        ossQuery.__n67b6264f96358a36a1900d4c(rowLimit);
                        // The page size here is fixed at 100. The page count and the remainder
                        // check below both use the configured RowLimit.
                        ossQuery.UI6UZ(100);
                        // The result type comes from GetSearchResultType, so an unmapped setting
                        // passes _None.
                        ossQuery.EIYs4(GetSearchResultType());
                        qurey = query.ToString();
                        // Any scope level other than Tenant limits results to searchSiteUrl. The
                        // URL is path-encoded and quoted, then used with Δ as the whole query when
                        // it is empty, or appended with Ε otherwise.
                        if (allScopes.SearchRuleSettings.SearchScopeLevel != SearchRuleSettings.SearchScopeLevels.Tenant)
                        {
                            if (string.IsNullOrWhiteSpace(qurey))
                            {
                                qurey = b.ar.Δ() + TextUtilities.FilterQuoter.Quotes(System.Web.HttpUtility.UrlPathEncode(searchSiteUrl));
                            }
                            else
                            {
                                qurey += b.ar.Ε() + TextUtilities.FilterQuoter.Quotes(System.Web.HttpUtility.UrlPathEncode(searchSiteUrl));
                            }
                        }

                        // ItemsOnly enumeration adds one more clause: Ζ alone on an empty query,
                        // or Η appended to an existing one.
                        if (allScopes.SearchRuleSettings.SearchEnumeration ==
                            SearchRuleSettings.SearchEnumerationLevel.ItemsOnly)
                        {
                            if (string.IsNullOrWhiteSpace(qurey))
                            {
                                qurey = b.ar.Ζ();
                            }
                            else
                            {
                                qurey += b.ar.Η();
                            }
                        }

                        ossQuery.__n832193442f143bd7f73e0a90(qurey);

                        // The handler is given this wizard, the site URL and the prepared query.
                        // The totals are read from the query object right after SendRequest
                        // returns.
                        ExportWizard.SearchRequestHandler requestHandler = new ExportWizard.SearchRequestHandler(this, siteConnection.GetObjectUrl(),
                                                                 ossQuery, searchService.__ne4e49f9f48beede450bd055a());
                        sapWrapper.SendRequest(RequestType.Search, requestHandler, false);
                        // The page count is integer division by RowLimit. For example, 250 rows
                        // with a RowLimit of 100 gives 2 before the remainder check.
                        totalRows = System.Convert.ToInt32(ossQuery.__nf39aa3e85a3b7f8f08a00fcd());
                        searchStatusMessage = ossQuery.__n3fdbfa986b86b4011d45958d();
                        numberOfrows = System.Convert.ToInt32(ossQuery.__nf39aa3e85a3b7f8f08a00fcd()) / System.Convert.ToInt32(allScopes.SearchRuleSettings.RowLimit);
                    }
                    else if (urlString == SearchServiceType.FASTSearch)
                    {
                        __nb4d7df16034c50d179745818.ISearchQuery fastQuery = new __nb4d7df16034c50d179745818.ix77hZ(siteConnection, siteConnection.GetSearchService());
                        fastQuery.__n67b6264f96358a36a1900d4c(rowLimit);
                        fastQuery.UI6UZ(100);
                        fastQuery.EIYs4(GetSearchResultType());

                        // An empty FAST query sends no request and only sets a status message.
                        if (string.IsNullOrWhiteSpace(query.ToString()))
                        {
                            searchStatusMessage = b.ar.Θ();
                        }
                        else
                        {
                            if (allScopes.SearchRuleSettings.SearchScopeLevel != SearchRuleSettings.SearchScopeLevels.Tenant)
                            {
                                // The FAST site restriction is joined with Ι and passed through
                                // sfiqp instead of Quotes.
                                qurey = query.ToString() + b.ar.Ι() + TextUtilities.FilterQuoter.sfiqp(System.Web.HttpUtility.UrlPathEncode(searchSiteUrl));
                            }
                            else
                            {
                                qurey = query.ToString();
                            }

                            if (allScopes.SearchRuleSettings.SearchEnumeration == SearchRuleSettings.SearchEnumerationLevel.ItemsOnly)
                            {
                                // ItemsOnly appends the Κ text to the FAST query.
                                qurey = qurey + b.ar.Κ();
                            }

                            // Surrounding whitespace is trimmed before the text is set on the
                            // query.
                            fastQuery.__n832193442f143bd7f73e0a90(qurey.Trim());

                            ExportWizard.SearchRequestHandler requestHandler = new ExportWizard.SearchRequestHandler(this, siteConnection.GetObjectUrl(),
                                                                     fastQuery, searchService.__ne4e49f9f48beede450bd055a());
                            sapWrapper.SendRequest(RequestType.Search, requestHandler, false);
                            totalRows = System.Convert.ToInt32(fastQuery.__nf39aa3e85a3b7f8f08a00fcd());
                            searchStatusMessage = fastQuery.__n3fdbfa986b86b4011d45958d();
                            // This uses the same page arithmetic as the OSS branch: the total
                            // divided by RowLimit, rounded down.
                            numberOfrows = System.Convert.ToInt32(fastQuery.__nf39aa3e85a3b7f8f08a00fcd()) / System.Convert.ToInt32(allScopes.SearchRuleSettings.RowLimit);
                        }
                    }

                    // The last partial page is counted. A total that is an exact multiple of
                    // RowLimit, or zero, adds nothing.
                    if (System.Convert.ToInt32(totalRows) % System.Convert.ToInt32(allScopes.SearchRuleSettings.RowLimit) != 0 && totalRows > 0)
                    {
                        numberOfrows++;
                    }
                }
            } catch (System.Exception searchResultsError)
            {
                // Search failures are logged, and the counts keep whatever values were assigned
                // before the error.
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.Λ(),
                                  b.ar.Μ(),
                                  searchResultsError.Message);
            }
        }

        /// <summary>
        /// Compare the site propery types.
        /// </summary>
        /// <param name="managedPropertyType">Type of the managed property.</param>
        /// <param name="refinerType">Type of the refiner.</param>
        /// <returns>Validation Status</returns>
        private bool IsMatchingPropertyType(string managedPropertyType, string refinerType)
        {
            // GetRefiners passes the rule's SubRules.Type as the first argument and the managed
            // property's field type name as the second. Each of four known first values accepts
            // specific second values, and the fourth accepts two. A null or any other first value
            // gives false.
            bool typeStatus = false;
            try
            {
                if (managedPropertyType == null)
                {
                    typeStatus = false;
                }
                else if (managedPropertyType == b.ar.vn())
                {
                    if (refinerType == b.ar.Ί())
                    {
                        typeStatus = true;
                    }
                }
                else if (managedPropertyType == b.ar.vo())
                {
                    if (refinerType == b.ar.Ό())
                    {
                        typeStatus = true;
                    }
                }
                else if (managedPropertyType == b.ar.Έ())
                {
                    if (refinerType == b.ar.Ύ())
                    {
                        typeStatus = true;
                    }
                }
                else if (managedPropertyType == b.ar.Ή())
                {
                    if (refinerType == b.ar.Ώ() ||
                        refinerType == b.ar.ΐ())
                    {
                        typeStatus = true;
                    }
                }
                else
                {
                    typeStatus = false;
                }
            } catch (System.Exception managedPropertyTypeError)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.vl(),
                                  b.ar.Α(),
                                  managedPropertyTypeError.Message);
            }

            return typeStatus;
        }

        /// <summary>
        /// Writes to log.
        /// </summary>
        /// <param name="taskVariableType">Type of the task variable.</param>
        /// <param name="variableType">Type of the variable.</param>
        /// <param name="rowLimit">The row limit.</param>
        /// <param name="authenticationMode">The authentication mode.</param>
        private void WriteToTaskLog(string taskVariableType, string variableType, string rowLimit, string authenticationMode)
        {
            // The delimiter is read outside the try, so a failure there is not caught here. Only
            // an empty string falls back to b.ar.º(). A null delimiter is passed on as is.
            string contextInfoString = exportClient.GetListDelimiter();

            if (contextInfoString == string.Empty)
            {
                contextInfoString = b.ar.º();
            }

            try
            {
                // The four values pass through sfiqp and are written with the b.ar.vk() format,
                // with the delimiter as the first argument. Flush makes each line reach the log
                // right away.
                taskLogWriter.WriteLine(b.ar.vk(), contextInfoString, TextUtilities.FilterQuoter.sfiqp(taskVariableType),
                                                 TextUtilities.FilterQuoter.sfiqp(variableType), TextUtilities.FilterQuoter.sfiqp(rowLimit), TextUtilities.FilterQuoter.sfiqp(authenticationMode));
                taskLogWriter.Flush();
            } catch (System.Exception fileLogError)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.vl(),
                                  b.ar.vm(),
                                  fileLogError.Message);
            }
        }


        /// <summary>
        /// Gets the title from row.
        /// </summary>
        /// <param name="searchResultRow">The search result row.</param>
        /// <returns></returns>
        static private string GetTitleFromRow(System.Data.DataRow searchResultRow)
        {
            // DataRowExtensions.Field<string> returns null when the cell is DBNull.
            return System.Data.DataRowExtensions.Field<string>(searchResultRow, b.ar.vj());
        }

        /// <summary>
        /// Gets the permission kind.
        /// </summary>
        /// <param name="kinds">The kinds.</param>
        /// <returns>permission Kind</returns>
        static private string GetPermissionKind(Microsoft.SharePoint.Client.PermissionKind kinds)
        {
            // This returns the enum member's name, or its numeric value when the value is not a
            // defined member.
            return kinds.ToString();
        }

        /// <summary>
        /// Gets the name of the login.
        /// </summary>
        /// <param name="memberPrincipal">The member principal.</param>
        /// <returns></returns>
        static private string GetLoginName(System.DirectoryServices.AccountManagement.Principal memberPrincipal)
        {
            // This returns the principal's Name, the same value GetPrincipalName returns.
            return memberPrincipal.Name;
        }

        /// <summary>
        /// Gets the name of the principal.
        /// </summary>
        /// <param name="memberPrincipal">The member principal.</param>
        /// <returns></returns>
        static private string GetPrincipalName(System.DirectoryServices.AccountManagement.Principal memberPrincipal)
        {
            return memberPrincipal.Name;
        }

        #endregion Private_Methods

        #region Nested_Type

        private partial struct ListViewImage
        {
            // Methods
            internal ListViewImage(string imageUrl)
            {
                // An index of -1 marks an image that has only a URL, and GetImageKey relies on
                // that.
                imageIndex = -1;
                this.imageUrl = imageUrl;
            }

            internal ListViewImage(int listviewID, string listviewImagUrl)
            {
                // An explicit index lets the same URL produce distinct keys for different list
                // views.
                imageIndex = listviewID;
                imageUrl = listviewImagUrl;
            }

            internal string GetImageKey()
            {
                // For an unindexed image, the key is just the URL.
                if (imageIndex == -1)
                {
                    return imageUrl;
                }

                // Indexed images combine the URL and index using the b.ar.vi() format, so one URL
                // with two indexes gives two different keys.
                return string.Format(b.ar.vi(), imageUrl, imageIndex);
            }
        }

        #endregion
    }
}
