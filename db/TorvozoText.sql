-- TorvozoText: the text catalogues of the C# assemblies (formerly "<Assembly>.mdb" files), read by
-- Torvozo.Internationalization. Numbered texts: Domain + Number; keyed texts: Domain = key, Number 0.
-- Culture 'Undefined' holds the text for every culture. A missing text shows its key.
CREATE TABLE LocalizedText (
  FileName varchar(100) NOT NULL,
  Domain varchar(100) NOT NULL,
  Number integer NOT NULL DEFAULT 0,
  Culture varchar(20) NOT NULL DEFAULT 'Undefined',
  Text varchar(2000),
  PRIMARY KEY (FileName, Domain, Number, Culture)
);
-- The list panel's tool bar and menus (059 ObjectPadControl, through 006's CGL_ texts): their
-- designer texts are blank.
INSERT INTO LocalizedText (FileName, Domain, Text) VALUES
  ('Torvozo.PresentationLayer.mdb', 'CGL_ObjectPadControl_ButtonOpen_Text', 'Open'),
  ('Torvozo.PresentationLayer.mdb', 'CGL_ObjectPadControl_ButtonAdd_Text', 'Add'),
  ('Torvozo.PresentationLayer.mdb', 'CGL_ObjectPadControl_ButtonAddSplit_Text', 'Add'),
  ('Torvozo.PresentationLayer.mdb', 'CGL_ObjectPadControl_ButtonDuplicate_Text', 'Duplicate'),
  ('Torvozo.PresentationLayer.mdb', 'CGL_ObjectPadControl_ButtonDelete_Text', 'Delete'),
  ('Torvozo.PresentationLayer.mdb', 'CGL_ObjectPadControl_ButtonUpdateAdditionalFilters_ToolTip', 'Extra filters'),
  ('Torvozo.PresentationLayer.mdb', 'CGL_ObjectPadControl_ButtonApplyFilter_ToolTip', 'Apply the filter'),
  ('Torvozo.PresentationLayer.mdb', 'CGL_ObjectPadControl_ButtonResetFilter_ToolTip', 'Reset the filter'),
  ('Torvozo.PresentationLayer.mdb', 'CGL_ObjectPadControl_ContextMenuItemOpen_Text', 'Open'),
  ('Torvozo.PresentationLayer.mdb', 'CGL_ObjectPadControl_ContextMenuItemDuplicate_Text', 'Duplicate'),
  ('Torvozo.PresentationLayer.mdb', 'CGL_ObjectPadControl_ContextMenuItemDelete_Text', 'Delete'),
  ('Torvozo.PresentationLayer.mdb', 'CGL_ObjectPadControl_MenuItemViewGrid_Text', 'List'),
  ('Torvozo.PresentationLayer.mdb', 'CGL_ObjectPadControl_MenuItemViewGridReportSheet_Text', 'List and report'),
  ('Torvozo.PresentationLayer.mdb', 'CGL_ObjectPadControl_MenuItemViewGridAdvancedFilter_Text', 'List and filter'),
  ('Torvozo.PresentationLayer.mdb', 'CGL_ObjectPadControl_ContextMenuItemApplyFilter_Text', 'Apply the filter'),
  ('Torvozo.PresentationLayer.mdb', 'CGL_ObjectPadControl_ContextMenuItemResetFilter_Text', 'Reset the filter'),
  ('Torvozo.PresentationLayer.mdb', 'CGL_ObjectPadControl_ContextMenuItemUpdateAdditionalFilters_Text', 'Extra filters'),
  ('Torvozo.PresentationLayer.mdb', 'CGL_ObjectPadControl_ContextMenuItemPrintGrid_Text', 'Print the list'),
  ('Torvozo.PresentationLayer.mdb', 'CGL_ObjectPadControl_MenuItemPreviewGrid_Text', 'List'),
  ('Torvozo.PresentationLayer.mdb', 'CGL_ObjectPadControl_MenuItemPreviewReportSheet_Text', 'Report'),
  ('Torvozo.PresentationLayer.mdb', 'CGL_ObjectPadControl_MenuItemPrintGrid_Text', 'List'),
  ('Torvozo.PresentationLayer.mdb', 'CGL_ObjectPadControl_MenuItemPrintReportSheet_Text', 'Report');
-- The property sheet's tool bar (059 PropertySheetForm).
INSERT INTO LocalizedText (FileName, Domain, Text) VALUES
  ('Torvozo.PresentationLayer.mdb', 'CGL_PropertySheetForm_ToolBarButtonPreview_ToolTip', 'Preview'),
  ('Torvozo.PresentationLayer.mdb', 'CGL_PropertySheetForm_ToolBarButtonPrint_ToolTip', 'Print'),
  ('Torvozo.PresentationLayer.mdb', 'CGL_PropertySheetForm_MenuItemPreviewReportSheet_Text', 'Report'),
  ('Torvozo.PresentationLayer.mdb', 'CGL_PropertySheetForm_MenuItemPrintReportSheet_Text', 'Report');
-- The configurator's preference list (052, domain 0): its title and the kinds of preference it adds.
INSERT INTO LocalizedText (FileName, Domain, Number, Text) VALUES ('Torvozo.ConfiguratorApplication.mdb', '0', 19, 'Preferences'),
  ('Torvozo.ConfiguratorApplication.mdb', '0', 21, 'Cash desk preference'), ('Torvozo.ConfiguratorApplication.mdb', '0', 22, 'Sale profile preference'),
  ('Torvozo.ConfiguratorApplication.mdb', '0', 23, 'User preference');
-- The warnings the cash desk gives when a card's customer is chosen (054 CRMApplicationHelper, domain 1).
INSERT INTO LocalizedText (FileName, Domain, Number, Text) VALUES ('Torvozo.CRMApplication.mdb', '1', 0, 'The card is blocked.'),
  ('Torvozo.CRMApplication.mdb', '1', 1, 'The card is out of date.');
-- The wizard's buttons (006 FormAdditionalData, e.g. the cash desk's quick group wizard).
INSERT INTO LocalizedText (FileName, Domain, Text) VALUES ('Torvozo.PresentationLayer.mdb', 'FormAdditionalData_ApplyToAll', 'Apply to all'),
  ('Torvozo.PresentationLayer.mdb', 'FormAdditionalData_Back', '< Back'), ('Torvozo.PresentationLayer.mdb', 'FormAdditionalData_Next', 'Next >'),
  ('Torvozo.PresentationLayer.mdb', 'FormAdditionalData_Finish', 'Finish'), ('Torvozo.PresentationLayer.mdb', 'FormAdditionalData_Cancel', 'Cancel'),
  ('Torvozo.PresentationLayer.mdb', 'FormAdditionalData_Skip', 'Skip'), ('Torvozo.PresentationLayer.mdb', 'FormAdditionalData_FinishSkip', 'Skip and finish'),
  ('Torvozo.PresentationLayer.mdb', 'FormAdditionalData_Ok', 'OK');
