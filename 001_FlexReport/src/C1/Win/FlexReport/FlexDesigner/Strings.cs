namespace C1.Win.FlexReport.FlexDesigner {

	/// <summary>
	///A strongly-typed resource class, for looking up localized strings, etc.
	/// </summary>
	public class Strings {
		
		/// <summary>
		/// Holds whatever ResourceManager was last assigned through the ResourceManager property;
		/// this class never creates one, so it stays null until a caller sets it.
		/// </summary>
		private static global::System.Resources.ResourceManager resourceMan;
		
        /// <summary>
		///Returns the cached ResourceManager instance used by this class.
		/// </summary>
		[global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
		public static global::System.Resources.ResourceManager ResourceManager {
            // Returns the stored instance as is, which is null if nothing has been assigned yet.
            get {
                return global::C1.Win.FlexReport.FlexDesigner.Strings.resourceMan;
            }
            // Replacing the manager changes the source for every later lookup made through this
            // class.
            set {
                global::C1.Win.FlexReport.FlexDesigner.Strings.resourceMan = value;
            }
		}
		
		/// <summary>
		///Overrides the current thread's CurrentUICulture property for all
		///resource lookups using this strongly typed resource class.
		/// </summary>
		[global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
		public static global::System.Globalization.CultureInfo UICulture {
			// Reads the current thread's UI culture on every call; this class stores no culture of
			// its own.
			get {
				return global::System.Globalization.CultureInfo.CurrentUICulture;
			}
		}

		/// <summary>
		///Looks up a localized string similar to Not Specified.
		/// </summary>
		public static string NotSpecified {
			// Every property passes its own accessor as the lookup key and an English text to use
			// when no localized text is found. Renaming a property changes the key its
			// translations are found under.
			get {
				return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Not Specified");
			}
		}

		/// <summary>
		///Looks up a localized string similar to {0} / {1}.
		/// </summary>
		public static string SectionSubSectionCaptionFmt {
			// Takes two placeholders, {0} before the slash and {1} after it. With "Group1" and
			// "Header" the result is "Group1 / Header".
			get {
				return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "{0} / {1}");
			}
		}
		
		/// <summary>
		///Looks up a localized string similar to &lt;{0}&gt;.
		/// </summary>
		public static string UnnamedSubSectionFmt {
			// Takes one placeholder, shown inside angle brackets: "2" becomes "<2>". Translations
			// must keep {0}.
			get {
				return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "<{0}>");
			}
		}

		/// <summary>
		///Looks up a localized string similar to Undo_CreateSavedState is for top-level operations only..
		/// </summary>
		public static string Exception_Undo_CreateSavedState {
			// Exception message for starting a saved undo state anywhere other than a top-level
			// operation.
			get {
				return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Undo_CreateSavedState is for top-level operations only.");
			}
		}

		/// <summary>
		///Looks up a localized string similar to Undo_PushSavedState is for top-level operations only..
		/// </summary>
		public static string Exception_Undo_PushSavedState {
			// Exception message for pushing a saved undo state anywhere other than a top-level
			// operation.
			get {
				return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Undo_PushSavedState is for top-level operations only.");
			}
		}

		/// <summary>
		///Looks up a localized string similar to Undo_DiscardSavedState is for top-level operations only..
		/// </summary>
		public static string Exception_Undo_DiscardSavedState {
			// Exception message for discarding a saved undo state anywhere other than a top-level
			// operation.
			get {
				return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Undo_DiscardSavedState is for top-level operations only.");
			}
		}

		/// <summary>
		///Looks up a localized string similar to Cannot make unique name. Too many objects in the collection?.
		/// </summary>
		public static string Exception_MakeUniqueFieldName {
			// Exception message used when no unique field name can be made for the collection.
			get {
				return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Cannot make unique name. Too many objects in the collection?");
			}
		}

		/// <summary>
		///Looks up a localized string similar to BorderMulti needs an array with at least three values..
		/// </summary>
		public static string Exception_BorderMulti {
			// Exception message for a BorderMulti array with fewer than three values.
			get {
				return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "BorderMulti needs an array with at least three values.");
			}
		}

		/// <summary>
		///Looks up a localized string similar to BorderMulti needs at least two levels.
		/// </summary>
		public static string Exception_BuildMultiBorder {
			// Exception message for a multi-border with fewer than two levels.
			get {
				return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "BorderMulti needs at least two levels");
			}
		}

		/// <summary>
		///Looks up a localized string similar to Requires Windows 7 Platform Update.
		/// </summary>
		public static string DXSupportInfo {
			// Informational text about the platform requirement for DX rendering.
			get {
				return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Requires Windows 7 Platform Update");
			}
		}

		/// <summary>
		/// Texts for chart fields. Because lookups are keyed by the calling member, nested classes
		/// keep equal property names in different classes apart.
		/// </summary>
		public static class FlexChartField {
		
			/// <summary>
			///Looks up a localized string similar to No Series specified for {0}.
			///Use Series property to add series..
			/// </summary>
			public static string NoSeriesSpecified {
				get {
					// The fallback has an embedded "\n", so the message always shows on two lines.
					// {0} is the name of the chart field.
					return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "No Series specified for {0}.\nUse Series property to add series.");
				}
			}

			/// <summary>
			///Looks up a localized string similar to {0} CategoryGroups and {1} SeriesGroups specified for {2}, but where are no series in {2}.Series collection which should display grouped data..
			/// </summary>
			public static string NoSeriesUseGroups {
				get {
					// {2} appears twice, both times for the chart field name; {0} and {1} are the
					// group counts. A translation has to supply all three indexes or formatting
					// will fail.
					return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "{0} CategoryGroups and {1} SeriesGroups specified for {2}, but where are no series in {2}.Series collection which should display grouped data.");
				}
			}

			/// <summary>
			///Looks up a localized string similar to Series.
			/// </summary>
			public static string Series {
				get {
					return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Series");
				}
			}
		}

		/// <summary>
		/// Tooltip texts. They contain &lt;br&gt; and &lt;b&gt; tags, so they are meant for a
		/// control that renders this markup, not for plain text display.
		/// </summary>
		public static class Tooltips {
		
			/// <summary>
			///Looks up a localized string similar to Click to select the report object.&lt;br&gt;Selected objects&apos; 
			///properties are shown in the Properties window..
			/// </summary>
			public static string ReportSelector {
				get {
					// <br> breaks the tooltip into two lines.
					return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Click to select the report object.<br>Selected objects' properties are shown in the Properties window.");
				}
			}
			
			/// <summary>
			///Looks up a localized string similar to Indicator strip shows color-coded section types.&lt;br&gt;
			///Headers and footers of the same type have the same color.&lt;br&gt;
			///Sub-sections in a section are indicated by lighter tones of the base color..
			/// </summary>
			public static string LeftIndicatorMargin {
				get {
					// Three lines, split by <br>.
					return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Indicator strip shows color-coded section types.<br>Headers and footers of the same type have the same color.<br>Sub-sections in a section are indicated by lighter tones of the base color.");
				}
			}
			
			/// <summary>
			///Looks up a localized string similar to Collapse or expand all sub-sections within the current section.&lt;br&gt;
			///Note that when moved or resized, fields snap only to objects in expanded sections..
			/// </summary>
			public static string SectionCollapseButton {
				get {
					// The second line points out that snapping works only against fields in
					// expanded sections.
					return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Collapse or expand all sub-sections within the current section.<br>Note that when moved or resized, fields snap only to objects in expanded sections.");
				}
			}
			
			/// <summary>
			///Looks up a localized string similar to Collapse or expand the current sub-section.&lt;br&gt;
			///Note that when moved or resized, fields snap only to objects in expanded sub-sections..
			/// </summary>
			public static string BandCollapseButton {
				get {
					// Same note as the section button, but for a single sub-section.
					return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Collapse or expand the current sub-section.<br>Note that when moved or resized, fields snap only to objects in expanded sub-sections.");
				}
			}
			
			/// <summary>
			///Looks up a localized string similar to Detail section: repeated for every record in the main data source..
			/// </summary>
			public static string BandCaption_Detail {
				get {
					return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Detail section: repeated for every record in the main data source.");
				}
			}
			
			/// <summary>
			///Looks up a localized string similar to Report header section: appears once, in the beginning of the report..
			/// </summary>
			public static string BandCaption_Header {
				get {
					return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Report header section: appears once, in the beginning of the report.");
				}
			}
			
			/// <summary>
			///Looks up a localized string similar to Report footer section: appears once, in the end of the report..
			/// </summary>
			public static string BandCaption_Footer {
				get {
					return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Report footer section: appears once, in the end of the report.");
				}
			}
			
			/// <summary>
			///Looks up a localized string similar to Page header section: appears at the top of every page, subject to the setting of the Layout.PageHeader property..
			/// </summary>
			public static string BandCaption_PageHeader {
				get {
					return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Page header section: appears at the top of every page, subject to the setting of the Layout.PageHeader property.");
				}
			}
			
			/// <summary>
			///Looks up a localized string similar to Page footer section: appears at the bottom of every page, subject to the setting of the Layout.PageFooter property..
			/// </summary>
			public static string BandCaption_PageFooter {
				get {
					return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Page footer section: appears at the bottom of every page, subject to the setting of the Layout.PageFooter property.");
				}
			}
			
			/// <summary>
			///Looks up a localized string similar to Group header section (appears before level {0} groups)&lt;br&gt;
			///Section name: &lt;b&gt;{1}&lt;/b&gt; (SubSection &lt;b&gt;{2}&lt;/b&gt;)&lt;br&gt;
			///Group name: &lt;b&gt;{3}&lt;/b&gt;&lt;br&gt;
			///GroupBy: &lt;b&gt;{4}&lt;/b&gt;&lt;br&gt;
			///KeepTogether: &lt;b&gt;{5}&lt;/b&gt;&lt;br&gt;
			///Sort: &lt;b&gt;{6}&lt;/b&gt;.
			/// </summary>
			public static string BandCaption_GroupHeaderFmt {
				get {
					// Needs seven arguments, {0} to {6}: group level, section name, sub-section,
					// group name, GroupBy, KeepTogether and Sort. Supplying fewer throws a
					// FormatException.
					return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Group header section (appears before level {0} groups)<br>Section name: <b>{1}</b> (SubSection <b>{2}</b>)<br>Group name: <b>{3}</b><br>GroupBy: <b>{4}</b><br>KeepTogether: <b>{5}</b><br>Sort: <b>{6}</b>");
				}
			}
			
			/// <summary>
			///Looks up a localized string similar to Group footer section (appears after level {0} groups)&lt;br&gt;
			///Section name: &lt;b&gt;{1}&lt;/b&gt; (SubSection &lt;b&gt;{2}&lt;/b&gt;)&lt;br&gt;
			///Group name: &lt;b&gt;{3}&lt;/b&gt;&lt;br&gt;
			///GroupBy: &lt;b&gt;{4}&lt;/b&gt;&lt;br&gt;
			///KeepTogether: &lt;b&gt;{5}&lt;/b&gt;&lt;br&gt;
			///Sort: &lt;b&gt;{6}&lt;/b&gt;.
			/// </summary>
			public static string BandCaption_GroupFooterFmt {
				get {
					// Same seven arguments and order as the group header text.
					return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Group footer section (appears after level {0} groups)<br>Section name: <b>{1}</b> (SubSection <b>{2}</b>)<br>Group name: <b>{3}</b><br>GroupBy: <b>{4}</b><br>KeepTogether: <b>{5}</b><br>Sort: <b>{6}</b>");
				}
			}
			
			/// <summary>
			///Looks up a localized string similar to Sub-section {0} of the {1} section..
			/// </summary>
			public static string BandCaption_SubSectionFmt {
				get {
					// {0} is the sub-section and {1} the section that contains it.
					return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Sub-section {0} of the {1} section.");
				}
			}
			
			/// <summary>
			///Looks up a localized string similar to Name: &lt;b&gt;{0}&lt;/b&gt;&lt;br&gt;Type: &lt;b&gt;{1}&lt;/b&gt;&lt;br&gt;Left: &lt;b&gt;{2}&lt;/b&gt;, Top: &lt;b&gt;{3}&lt;/b&gt;, Width: &lt;b&gt;{4}&lt;/b&gt;, Height: &lt;b&gt;{5}&lt;/b&gt;.
			/// </summary>
			public static string FieldInfoFmt {
				get {
					// Needs six arguments, {0} to {5}: name, type, then left, top, width and
					// height.
					return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Name: <b>{0}</b><br>Type: <b>{1}</b><br>Left: <b>{2}</b>, Top: <b>{3}</b>, Width: <b>{4}</b>, Height: <b>{5}</b>");
				}
			}
		}

		/// <summary>
		/// Class name is kept exactly as written, because lookups are keyed by the calling member
		/// and its type.
		/// </summary>
		public static class PagagraphEditor {
		
			/// <summary>
			///Looks up a localized string similar to Insert Expression... (Ctrl+N).
			/// </summary>
			public static string InsertExpression {
				get {
					// The shortcut is part of the displayed text, so a translation should keep
					// "Ctrl+N".
					return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Insert Expression... (Ctrl+N)");
				}
			}
			
			/// <summary>
			///Looks up a localized string similar to Edit Expression... (Ctrl+E).
			/// </summary>
			public static string EditExpression {
				get {
					// The shortcut is part of the displayed text, so a translation should keep
					// "Ctrl+E".
					return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Edit Expression... (Ctrl+E)");
				}
			}
			
			/// <summary>
			///Looks up a localized string similar to Expression.
			/// </summary>
			public static string ExpressionName {
				get {
					return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Expression");
				}
			}
		}

		public static class VisualObjectDesigner {
		
			/// <summary>
			///Looks up a localized string similar to FlexReport visual..
			/// </summary>
			public static string Description {
				get {
					return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "FlexReport visual.");
				}
			}
			
			/// <summary>
			///Looks up a localized string similar to Collapse.
			/// </summary>
			public static string Collapse {
				get {
					return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Collapse");
				}
			}
			
			/// <summary>
			///Looks up a localized string similar to Expand.
			/// </summary>
			public static string Expand {
				get {
					return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Expand");
				}
			}
			
			/// <summary>
			///Looks up a localized string similar to Collapse All But This.
			/// </summary>
			public static string CollapseAllButThis {
				get {
					return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Collapse All But This");
				}
			}
		}

		public static class SectionDesigner {
		
			/// <summary>
			///Looks up a localized string similar to Section type: {0}{1}.
			/// </summary>
			public static string DescriptionFmt {
				get {
					// {1} comes straight after {0} with no separator, so any spacing has to be
					// inside the {1} argument.
					return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Section type: {0}{1}");
				}
			}
			
			/// <summary>
			///Looks up a localized string similar to Add SubSection.
			/// </summary>
			public static string AddSubSection {
				get {
					return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Add SubSection");
				}
			}
		}

		public static class SubSectionDesigner {
			
			/// <summary>
			///Looks up a localized string similar to Hidden..
			/// </summary>
			public static string Hidden {
				get {
					// The trailing period is part of the text.
					return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Hidden.");
				}
			}
			
			/// <summary>
			///Looks up a localized string similar to Add SubSection.
			/// </summary>
			public static string AddSubSection {
				get {
					return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Add SubSection");
				}
			}
			
			/// <summary>
			///Looks up a localized string similar to Move SubSection Up.
			/// </summary>
			public static string MoveSubSectionUp {
				get {
					return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Move SubSection Up");
				}
			}
			
			/// <summary>
			///Looks up a localized string similar to Move SubSection Down.
			/// </summary>
			public static string MoveSubSectionDown {
				get {
					return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Move SubSection Down");
				}
			}
		}
		
		public static class FieldDesigners {
		
			public static class Common {
				
				/// <summary>
				///Looks up a localized string similar to Calculated.
				/// </summary>
				public static string Databound {
					get {
						// The property is named Databound but its text reads "Calculated"; the
						// lookup key follows the property name, not the text.
						return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Calculated");
					}
				}
				
				/// <summary>
				///Looks up a localized string similar to Static.
				/// </summary>
				public static string Static {
					get {
						return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Static");
					}
				}
				
				/// <summary>
				///Looks up a localized string similar to (unknown).
				/// </summary>
				public static string UnknownInParens {
					get {
						return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "(unknown)");
					}
				}
				
				/// <summary>
				///Looks up a localized string similar to (empty).
				/// </summary>
				public static string EmptyInParens {
					get {
						return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "(empty)");
					}
				}
				
				/// <summary>
				///Looks up a localized string similar to Edit Expression....
				/// </summary>
				public static string EditExpression {
					get {
						return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Edit Expression...");
					}
				}
				
				/// <summary>
				///Looks up a localized string similar to Edit Text (F2).
				/// </summary>
				public static string Edit {
					get {
						// The F2 shortcut is part of the displayed text.
						return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Edit Text (F2)");
					}
				}
			}

			public static class FieldBase {
			
				/// <summary>
				///Looks up a localized string similar to FlexReport field..
				/// </summary>
				public static string Description {
					get {
						return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "FlexReport field.");
					}
				}
			}

			public static class BarCodeField {
			
				/// <summary>
				///Looks up a localized string similar to {0}, Barcode type {1}..
				/// </summary>
				public static string DescriptionFmt {
					get {
						// {0} is the general field description and {1} the barcode type.
						return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "{0}, Barcode type {1}.");
					}
				}
			}

			public static class ChartField {
			
				/// <summary>
				///Looks up a localized string similar to Exception occurs:
				///{0}.
				/// </summary>
				public static string ExceptionOccurs {
					get {
						// Uses "\r\n", so the exception text from {0} always starts on its own
						// line.
						return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Exception occurs:\r\n{0}");
					}
				}
			
				/// <summary>
				///Looks up a localized string similar to (Default).
				/// </summary>
				public static string DefaultDataSource {
					get {
						return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "(Default)");
					}
				}
				
				/// <summary>
				///Looks up a localized string similar to Data source: {0}, Visualization: {1}..
				/// </summary>
				public static string DescriptionFmt {
					get {
						// {0} is the data source and {1} the visualization.
						return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Data source: {0}, Visualization: {1}.");
					}
				}
				
				/// <summary>
				///Looks up a localized string similar to Chart Data Source....
				/// </summary>
				public static string ContextMenu_DataSource {
					get {
						return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Chart Data Source...");
					}
				}

				/// <summary>
				///Looks up a localized string similar to Chart Properties....
				/// </summary>
				public static string ContextMenu_ChartProperties {
					get {
						return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Chart Properties...");
					}
				}

				/// <summary>
				///Looks up a localized string similar to Chart Visual Effects....
				/// </summary>
				public static string ContextMenu_VisualEffects {
					get {
						return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Chart Visual Effects...");
					}
				}
				public static class DataGeneralPage {
				
					/// <summary>
					///Looks up a localized string similar to The data is not grouped and the first category group provides labels in X-Axis..
					/// </summary>
					public static string ToolTip_CheckboxForEach {
						get {
							// Tooltip for the option that keeps the data ungrouped, with labels
							// taken from the first category group.
							return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "The data is not grouped and the first category group provides labels in X-Axis.");
						}
					}
					
					/// <summary>
					///Looks up a localized string similar to By default, the point colors are generated by each series.&lt;br&gt;Check this to generate the colors by each category..
					/// </summary>
					public static string ToolTip_CheckboxColorByCategory {
						get {
							return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "By default, the point colors are generated by each series.<br>Check this to generate the colors by each category.");
						}
					}

					/// <summary>
					///Looks up a localized string similar to Stack the data of each series (for appropriate chart types)..
					/// </summary>
					public static string ToolTip_CheckboxStacked {
						get {
							return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Stack the data of each series (for appropriate chart types).");
						}
					}
					
					/// <summary>
					///Looks up a localized string similar to Specify the stacked chart is a 100% chart. Applies only for line, bar and area charts..
					/// </summary>
					public static string ToolTip_Checkbox100Percentage {
						get {
							return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Specify the stacked chart is a 100% chart. Applies only for line, bar and area charts.");
						}
					}
				}
				public static class DataGroupEditor {
				
					/// <summary>
					///Looks up a localized string similar to In ascending order.
					/// </summary>
					public static string Combobox_InAscendingOrder {
						get {
							return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "In ascending order");
						}
					}
					
					/// <summary>
					///Looks up a localized string similar to In descending order.
					/// </summary>
					public static string Combobox_InDescendingOrder {
						get {
							return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "In descending order");
						}
					}
					
					/// <summary>
					///Looks up a localized string similar to In original order.
					/// </summary>
					public static string Combobox_InOriginalOrder {
						get {
							return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "In original order");
						}
					}
					
					/// <summary>
					///Looks up a localized string similar to Does not sort.
					/// </summary>
					public static string Combobox_DoesNotSort {
						get {
							return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Does not sort");
						}
					}
					
					/// <summary>
					///Looks up a localized string similar to The name of the data group. &lt;br&gt;Can be referenced as the data scope name in the expression for this ChartField..
					/// </summary>
					public static string ToolTip_TextName {
						get {
							return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "The name of the data group. <br>Can be referenced as the data scope name in the expression for this ChartField.");
						}
					}
					
					/// <summary>
					///Looks up a localized string similar to The grouping expression for this data group. &lt;br&gt;The data is grouped base on the value of this expression..
					/// </summary>
					public static string ToolTip_ExpressionGroupBy {
						get {
							return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "The grouping expression for this data group. <br>The data is grouped base on the value of this expression.");
						}
					}
					
					/// <summary>
					///Looks up a localized string similar to The sorting expression for this data group. &lt;br&gt;The data groups are sorted based on the value of this expression..
					/// </summary>
					public static string ToolTip_ExpressionSortBy {
						get {
							return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "The sorting expression for this data group. <br>The data groups are sorted based on the value of this expression.");
						}
					}
					
					/// <summary>
					///Looks up a localized string similar to The label expression for this data group. &lt;br&gt;Specifies the label which is shown in the chart axis.&lt;br&gt;The group value is used if the label expression is empty..
					/// </summary>
					public static string ToolTip_ExpressionLabelBy {
						get {
							return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "The label expression for this data group. <br>Specifies the label which is shown in the chart axis.<br>The group value is used if the label expression is empty.");
						}
					}
					
					/// <summary>
					///Looks up a localized string similar to The filtering expression for this data group. &lt;br&gt;The group is filtered based on the value of this expression..
					/// </summary>
					public static string ToolTip_ExpressionFilterBy {
						get {
							return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "The filtering expression for this data group. <br>The group is filtered based on the value of this expression.");
						}
					}

					/// <summary>
					///Looks up a localized string similar to The name of the new group which hold all data in the filtered out gorups..
					/// </summary>
					public static string ToolTip_TextFilterOut {
						get {
							// The spelling inside the fallback text is shown to users as written
							// here.
							return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "The name of the new group which hold all data in the filtered out gorups.");
						}
					}

					/// <summary>
					///Looks up a localized string similar to Uncheck it to discard the groups which are filtered out. .
					/// </summary>
					public static string ToolTip_CheckboxFilterOut {
						get {
							// The trailing space is part of the fallback text.
							return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Uncheck it to discard the groups which are filtered out. ");
						}
					}

					/// <summary>
					///Looks up a localized string similar to The sorting type for this data group..
					/// </summary>
					public static string ToolTip_ComboboxSortType {
						get {
							return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "The sorting type for this data group.");
						}
					}
				}
				public static class FieldDataGeneralPage {
					
					/// <summary>
					///Looks up a localized string similar to The external filter expression for custom data source. &lt;br&gt;Available when the Data Source Name is not empty..
					/// </summary>
					public static string ToolTip_ExpressionFilter {
						get {
							// Tooltip explaining the filter is only available when a data source
							// name is set.
							return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "The external filter expression for custom data source. <br>Available when the Data Source Name is not empty.");
						}
					}
					
					/// <summary>
					///Looks up a localized string similar to Select the data source name for this ChartField. &lt;br&gt;Empty string means using the default main data source with default data scope..
					/// </summary>
					public static string ToolTip_DataSourceEditor {
						get {
							return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Select the data source name for this ChartField. <br>Empty string means using the default main data source with default data scope.");
						}
					}
				}
				public static class GeneralSimple2DPage {
				
					/// <summary>
					///Looks up a localized string similar to Select it to make it a simple 2D chart, with the following settings:&lt;br&gt;1) VisualizationType is Chart2D.&lt;br&gt;2) ChartType is XYPlot, Bar, Pie or Area.&lt;br&gt;3) ChartData.IsForEachRecord is true.&lt;br&gt;4) Has one category group (except XYPlot chart).&lt;br&gt;5) Has no series group.&lt;br&gt;6) Has one series value..
					/// </summary>
					public static string ToolTip_CheckBoxSimple2DChart {
						get {
							// Lists six conditions separated by <br>; a translation should keep
							// them in this order.
							return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Select it to make it a simple 2D chart, with the following settings:<br>1) VisualizationType is Chart2D.<br>2) ChartType is XYPlot, Bar, Pie or Area.<br>3) ChartData.IsForEachRecord is true.<br>4) Has one category group (except XYPlot chart).<br>5) Has no series group.<br>6) Has one series value.");
						}
					}
					
					/// <summary>
					///Looks up a localized string similar to Select it to show the chart plot area in 3D view port..
					/// </summary>
					public static string ToolTip_CheckBoxUse3D {
						get {
							return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Select it to show the chart plot area in 3D view port.");
						}
					}
				}
				public static class SeriesGeneralEditor {
				
					/// <summary>
					///Looks up a localized string similar to The label of the series. It specifies the text of the legend entry..
					/// </summary>
					public static string ToolTip_TextLabel {
						get {
							return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "The label of the series. It specifies the text of the legend entry.");
						}
					}
				}
				public static class SeriesStyleEditor {
				
					/// <summary>
					///Looks up a localized string similar to Line passes smoothly through each data point.&lt;br&gt;There are no sharp corners and no abrupt changes in the tightness of the curve..
					/// </summary>
					public static string ToolTip_CheckboxSmoothed {
						get {
							return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Line passes smoothly through each data point.<br>There are no sharp corners and no abrupt changes in the tightness of the curve.");
						}
					}
				}
			}
			
			public static class ImageField {
			
				/// <summary>
				///Looks up a localized string similar to Edit Picture....
				/// </summary>
				public static string ContextMenu_EditPicture {
					get {
						return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Edit Picture...");
					}
				}

				/// <summary>
				///Looks up a localized string similar to Clear Picture.
				/// </summary>
				public static string ContextMenu_ClearPicture {
					get {
						return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Clear Picture");
					}
				}

				/// <summary>
				///Looks up a localized string similar to Image source: {0}.
				/// </summary>
				public static string DescriptionFmt {
					get {
						return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Image source: {0}");
					}
				}
				

				/// <summary>
				///Looks up a localized string similar to Expression:.
				/// </summary>
				public static string Expression {
					get {
						return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Expression:");
					}
				}
				
				/// <summary>
				///Looks up a localized string similar to File:.
				/// </summary>
				public static string File {
					get {
						return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "File:");
					}
				}

				/// <summary>
				///Looks up a localized string similar to Url:.
				/// </summary>
				public static string Url {
					get {
						return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Url:");
					}
				}

				/// <summary>
				///Looks up a localized string similar to Unknown:.
				/// </summary>
				public static string Unknown {
					get {
						return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Unknown:");
					}
				}
			}
			
			public static class Field {
			
				/// <summary>
				///Looks up a localized string similar to Legacy field, Calculated: {0}.
				/// </summary>
				public static string DescriptionFmt {
					get {
						// {0} tells whether the field is calculated.
						return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Legacy field, Calculated: {0}");
					}
				}
				
				/// <summary>
				///Looks up a localized string similar to Custom field {0}, Calculated: {1}.
				/// </summary>
				public static string CustomFieldDescriptionFmt {
					get {
						// {0} is the custom field type and {1} tells whether it is calculated.
						return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Custom field {0}, Calculated: {1}");
					}
				}

				/// <summary>
				///Looks up a localized string similar to Subreport: .
				/// </summary>
				public static string SubreportText {
					get {
						// Ends with a space so text can be added straight after it.
						return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Subreport: ");
					}
				}

				/// <summary>
				///Looks up a localized string similar to Filter expression: .
				/// </summary>
				public static string SubreportFilterText {
					get {
						// Ends with a space so the expression can be added straight after it.
						return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Filter expression: ");
					}
				}

				/// <summary>
				///Looks up a localized string similar to  parameter(s) passed to subreport.
				/// </summary>
				public static string SubreportParameterValues {
					get {
						// Starts with a space because the parameter count is placed in front of
						// it.
						return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), " parameter(s) passed to subreport");
					}
				}
			}
			
			public static class ShapeField {
			
				/// <summary>
				///Looks up a localized string similar to Shape type: {0}..
				/// </summary>
				public static string DescriptionFmt {
					get {
						return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Shape type: {0}.");
					}
				}
			}
			
			public static class SubreportField {
			
				/// <summary>
				///Looks up a localized string similar to Subreport: &quot;{0}&quot;..
				/// </summary>
				public static string DescriptionFmt {
					get {
						// {0} is shown in double quotes.
						return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Subreport: \"{0}\".");
					}
				}
				
				/// <summary>
				///Looks up a localized string similar to Link Subreport....
				/// </summary>
				public static string LinkSubreport {
					get {
						return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Link Subreport...");
					}
				}
				
				/// <summary>
				///Looks up a localized string similar to Edit Subreport.
				/// </summary>
				public static string GoToSubreport {
					get {
						return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Edit Subreport");
					}
				}
			}
			
			public static class ParagraphField {
			
				/// <summary>
				///Looks up a localized string similar to Formatted text..
				/// </summary>
				public static string DescriptionFmt {
					get {
						return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "Formatted text.");
					}
				}
			}
			
			public static class RtfField {
			
				/// <summary>
				///Looks up a localized string similar to RTF text, {0}.
				/// </summary>
				public static string DescriptionFmt {
					get {
						// {0} is a description of the RTF content.
						return global::C1.Win.Localization.StringsManager.GetString(global::System.Reflection.MethodBase.GetCurrentMethod(), "RTF text, {0}");
					}
				}
			}
		}
	}
}
