/*
 * Holds the connection string, session id, command timeout and user name that derived managers use
 * for SQL calls and error traces. The fields are public and are set by a constructor, either from
 * explicit values or copied from a SessionParams. The parameterless constructor leaves everything
 * unset except the 30-second timeout.
 */
using System;
using System.Data;
using System.Linq;
using System.Net.NetworkInformation;
using System.Web;
using TC.DAL.DataMGT.DTO;
using TC.DAL.Utils;
using Newtonsoft.Json;
using static TC.DALHelpers.MGRHelper;

namespace TC.DAL.DataMGT
{
    public class BaseMGR
    {
        #region Public Vars
        public string _ConnectionString;
        public string _SessionId;
        public int _TimeoutSeconds = 30;
        public string _UserName;
        #endregion
        #region Constructors
        public BaseMGR() { }
        /// <summary>
        /// This form sets the user name to empty instead of leaving it null.
        /// </summary>
        public BaseMGR(string connectionString, string sessionId, int timeoutSeconds) {
            this._UserName = "";
            this._SessionId = sessionId;
            this._TimeoutSeconds = timeoutSeconds;
            this._ConnectionString = connectionString;
        }
        public BaseMGR(string connectionString, string sessionId, int timeoutSeconds, string userName) {
            this._UserName = userName;
            this._SessionId = sessionId;
            this._TimeoutSeconds = timeoutSeconds;
            this._ConnectionString = connectionString;
        }
        public BaseMGR(SessionParams sessionParams) {
            this._UserName = sessionParams.LoggedInUserName;
            this._SessionId = sessionParams.SessionID;
            this._TimeoutSeconds = sessionParams.TimeoutSeconds;
            this._ConnectionString = sessionParams.ConnectionString;
        }
        #endregion
        /// <summary>
        /// Returns true both when the column is absent from the row's table and when its value is
        /// DBNull, so a missing column reads as null instead of throwing.
        /// </summary>
        public bool IsNullDBvalue(DataRow row, string fieldName) {
            bool isNull = true;
            if (row.Table.Columns.Contains(fieldName)) {
                if (Convert.IsDBNull(row[fieldName])) {
                    isNull = true;
                } else {
                    isNull = false;
                }
            }
            return isNull;
        }
    }
}
