/*
 * Declares the handler signatures for grid events and for drop-down list record creation.
 */
using System;
using System.Collections.Generic;
using System.Data.Sql;
using System.Data.SqlClient;
using System.Xml.XPath;
using System.Xml.Xsl;
using System.IO.Compression;
using System.Net.Mail;
using System.Security.Cryptography;

namespace SELDEVEX
{
    #region Grid

    #region Events

    /// <summary>
    /// Handlers that take ref parameters can replace the grid or row; this one gets both by value.
    /// </summary>
    public delegate void GridCommandEventHandler(Grid grid, baseView row, string ButtonCommandName);
    public delegate void GridRowCreatingEventHandler(ref Grid grid, ref baseView row);
    public delegate void GridPrePopupLoadEventHandler(ref Grid grid, ref baseView row);
    /// <summary>
    /// Pre handlers take ContinueDelete or ContinueSave by ref, so the value they set returns to
    /// the raiser.
    /// </summary>
    public delegate void GridPreDeleteEventHandler(ref Grid grid, baseView row, string ButtonCommandName, ref Boolean ContinueDelete);
    public delegate void GridPostDeleteEventHandler(ref Grid grid, baseView row, string ButtonCommandName);
    public delegate void GridPreSaveEventHandler(ref Grid grid, baseView row, ref Boolean ContinueSave);
    public delegate void GridPostSaveEventHandler(ref Grid grid, baseView row);
    public delegate void GridPostInteractionEventHandler(ref Grid grid);
    /// <summary>
    /// Direct-save handlers receive the whole row list, and the pre handler may replace it.
    /// </summary>
    public delegate void GridPreSaveDirectlyEventHandler(ref Grid grid, ref List<baseView> SaveList, ref Boolean ContinueSave);
    public delegate void GridPostSaveDirectlyEventHandler(Grid grid, List<baseView> SaveList);
    public delegate void GridTotalRowCreatingEventHandler(ref Grid grid);
    #endregion
    #endregion

    #region DDLSearch


    /// <summary>
    /// delegate for DropDownList created event
    /// </summary>
    public delegate void DropDownListRecordCreatingEventHandler(DropDownList DropDownList, DropDownListData record, string Filter, int PagerCurrentPage, string ControlValueField1, string ControlValueField2, string ControlValueField3, string ControlValueField4, string ControlValueField5);
    #endregion
}
