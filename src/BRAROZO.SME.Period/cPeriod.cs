/*
 * Models an accounting period, with its start and end dates, its period and year numbers, and
 * period-end flags for the sales, purchase, nominal and stock ledgers. It also provides a bindable
 * list that loads such periods. A cPeriod keeps its values in private fields behind properties. It
 * loads itself through GetPeriod or Refresh and writes or removes its row through Save and Delete
 * via QueryLibPeriod. A group of Get methods runs single-row stored procedures through dataLayer
 * and returns one value without changing the object. Some of these queries run on the object's own
 * OleConnection and OleTransaction when they are set, and otherwise open through the
 * ConnectionBroker string. BeginEdit takes a snapshot that CancelEdit partly restores. cPeriodList
 * fills itself from an adapter or a reader, remembers the item last picked by its lookups, and in
 * Update saves each item flagged as changed.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.OleDb;
using System.Collections;
using BRAROZO.Core.DataAccess;
namespace BRAROZO.SME.Period
{
    #region cPeriod
    /// <summary>
    /// One period row together with its ledger period-end flags. Save and Refresh catch their own
    /// exceptions and queue them through AddMessage instead of throwing. Delete and the Get methods
    /// let exceptions reach the caller.
    /// </summary>
    [TypedCollection(typeof(cPeriod))]
    public class cPeriod : IObject, System.ComponentModel.IEditableObject
    {
       
        #region declarations
        /// <summary>
        /// Starts true for every new object. Save sets it to false once nPeriodNo is nonzero, and
        /// nothing else in this class sets it.
        /// </summary>
        private bool boolIsNew = true;
        /// <summary>
        /// Lets BeginEdit run only once per edit, so a second BeginEdit keeps the first snapshot.
        /// It also makes CancelEdit do nothing outside an edit.
        /// </summary>
        private bool boolIsEditing = false;
        /// <summary>
        /// Set by BeginEdit and read by cPeriodList.Update to pick which items to save. Only the
        /// HasChanged and Changed setters clear it.
        /// </summary>
        private bool hasChanged = false;
        /// <summary>
        /// Overwritten by the value SavePeriod returns and set to 0 by Delete. Save and Refresh
        /// return it.
        /// </summary>
        private int nPeriodNo = 0;
        /// <summary>
        /// Key that Refresh queries by, that Save passes to SavePeriod, and that EndPeriod passes
        /// to the ledger updates.
        /// </summary>
        private int nPeriodId = 0;
        private int nPeriodYearID = 0;
        /// <summary>
        /// Until a real date is loaded, this fixed default marks an unset date.
        /// </summary>
        private System.DateTime dtPeriodStartDate = new System.DateTime(1801, 1, 1);
        /// <summary>
        /// Both date fields start at this default and are the fields ZeroOutDateFractions trims.
        /// </summary>
        private System.DateTime dtPeriodEndDate = new System.DateTime(1801, 1, 1);
        private bool bSalesPeriodEnd = false;
        private bool bPurchasePeriodEnd = false;
        private bool bNominalPeriodEnd = false;
        private bool bStockPeriodEnd = false;
        private bool bNotValidPeriod = false;
        private bool bPessimistic = false;
        /// <summary>
        /// Holds the construction time until Save stamps the time of each save attempt.
        /// </summary>
        private DateTime dtLastChange = DateTime.Now;
        /// <summary>
        /// Receives the exceptions caught in Save and Refresh, so callers of those methods see no
        /// exception and have to look here.
        /// </summary>
        private ExceptionQueue exQueue = new ExceptionQueue();
        /// <summary>
        /// When set, GetPeriod runs its command on this connection instead of the broker string.
        /// </summary>
        private OleDbConnection oleConnection = null;
        /// <summary>
        /// GetYearEndPeriodID switches to the own-connection path only when this is non-null,
        /// whereas the GetPeriod overloads test the connection instead.
        /// </summary>
        private OleDbTransaction oleTransaction = null;
        /// <summary>
        /// Shallow copy made by BeginEdit and read by CancelEdit. It is nulled after a cancel but
        /// not after EndEdit.
        /// </summary>
        private cPeriod oldPeriod = null;
        /// <summary>
        /// Broker string passed to every QueryLibPeriod and dataLayer call that does not use the
        /// own connection.
        /// </summary>
        private string connectString;
        
        #endregion declarations

        #region constructors
        /// <summary>
        /// Leaves the broker string null. Trimming the default dates changes nothing, since they
        /// already fall at midnight.
        /// </summary>
        public cPeriod()
        {
            ZeroOutDateFractions();
        }

        /// <summary>
        /// Use when only broker-based queries are needed. OleConnection and OleTransaction stay
        /// null.
        /// </summary>
        public cPeriod(string connectBroker)
        {
            connectString = connectBroker;
            ZeroOutDateFractions();
        }
        /// <summary>
        /// Supplies a connection and transaction, so GetPeriod uses them and GetYearEndPeriodID
        /// uses them whenever the transaction is non-null.
        /// </summary>
        public cPeriod(string connectBroker,OleDbConnection oleConnection,OleDbTransaction oleTransaction)
        {
            ConnectionBroker=connectBroker;
            OleConnection =  oleConnection;
            OleTransaction =oleTransaction;
            ZeroOutDateFractions();
        }
        /// <summary>
        /// The dates are assigned before ZeroOutDateFractions runs, so their time of day is
        /// dropped. For example, a start of 5 Mar 14:30:15.250 becomes 5 Mar 00:00:00.000.
        /// </summary>
        public cPeriod(PeriodEndType NewSchedule, DateTime NewStartDate, DateTime NewEndDate, 
                       int Number,string connectBroker, OleDbConnection oleConnection, OleDbTransaction oleTransaction)
        {
            // The Schedule setter fires OnDataChanged, but no handler can be attached yet inside
            // the constructor, so nothing is raised.
            Schedule = NewSchedule;
            PeriodStartDate = NewStartDate;
            PeriodEndDate = NewEndDate;
            PeriodNo = Number;
            ConnectionBroker=connectBroker;
            OleConnection =  oleConnection;
            OleTransaction =oleTransaction;
            ZeroOutDateFractions();
        }
        #endregion constructors
        #region Properties
        private PeriodEndType _Schedule;
        /// <summary>
        /// The only setter in this class that raises OnDataChanged. All the other property setters
        /// just assign.
        /// </summary>
        public PeriodEndType Schedule
        {
            get { return _Schedule; }
            set
            {
                _Schedule = value;
                if (OnDataChanged != null) OnDataChanged(this);
            }
        }

        public TimeSpan Duration
        {
            // Counts both end days. Start 1 Jan and end 31 Jan give 30 days plus 1, which is 31
            // days. Any time-of-day parts on the dates carry into the result.
            get { return PeriodEndDate - PeriodStartDate + (new TimeSpan(1, 0, 0, 0)); }
        }

        // if this period ends materially on the last day of the month
        public bool EndsOnLastDayOfMonth
        {
            get
            {
                bool bEndsOnLastDayOfMonth = false;
                // Compares against the real length of the end month. An end of 28 Feb 2023 gives
                // 28 days, so true; 28 Feb 2024 gives 29 days, so false.
                int nDaysInEndMonth = System.DateTime.DaysInMonth(PeriodEndDate.Year, PeriodEndDate.Month);
                if (PeriodEndDate.Day == nDaysInEndMonth) bEndsOnLastDayOfMonth = true;
                return bEndsOnLastDayOfMonth;
            }
        }

        public bool EndsOnFirstDayOfMonth
        {
            get
            {
                bool bEndsOnFirstDayOfMonth = false;
                // Looks at the day number only, ignoring the month and the time.
                if (PeriodEndDate.Day == 1) bEndsOnFirstDayOfMonth = true;
                return bEndsOnFirstDayOfMonth;
            }
        }

        public bool StartsOnFirstDayOfMonth
        {
            get
            {
                bool bStartsOnFirstDayOfMonth = false;
                // True for any start on day 1, whatever the month or year.
                if (PeriodStartDate.Day == 1) bStartsOnFirstDayOfMonth = true;
                return bStartsOnFirstDayOfMonth;
            }
        }
        public bool EndsInFebruary
        {
            get
            {
                bool bEndsInFebruary = false;
                // Tests the end date's month only. A period starting in February but ending in
                // March gives false.
                if (PeriodEndDate.Month == 2) bEndsInFebruary = true;
                return bEndsInFebruary;
            }
        }
        public bool IsNew
        {
            get
            {
                return boolIsNew;
            }
            set
            {
                boolIsNew = value;
            }
        }
        public bool IsEditing
        {
            get
            {
                return boolIsEditing;
            }
            set
            {
                boolIsEditing = value;
            }
        }
        public bool HasChanged
        {
            get
            {
                return hasChanged;
            }
            set
            {
                hasChanged = value;
            }
        }
        #endregion Properties



        #region methods
        public bool StartsInLeapYear
        {
            get
            {
                // Uses only the start date's year. A period from Dec 2023 to Jan 2024 gives false
                // here but true in EndsInLeapYear.
                return System.DateTime.IsLeapYear(PeriodStartDate.Year);
            }
        }
        public bool EndsInLeapYear
        {
            get
            {
                return System.DateTime.IsLeapYear(PeriodEndDate.Year);
            }
        }
        public bool StartsOnLastDayOfMonth
        {
            get
            {
                bool bStartsOnLastDayOfMonth = false;
                // Mirrors EndsOnLastDayOfMonth for the start date. A start of 30 Apr gives true,
                // and so does 29 Feb 2024.
                int nDaysInStartMonth = System.DateTime.DaysInMonth(PeriodStartDate.Year, PeriodStartDate.Month);
                if (PeriodStartDate.Day == nDaysInStartMonth) bStartsOnLastDayOfMonth = true;
                return bStartsOnLastDayOfMonth;
            }
        }
        public void SetStartToFirstDayOfMonth()
        {
            // Steps back by day minus one so the time of day stays. A start of 17 Mar 10:00 has
            // nDateStart 16, and AddDays(-16) gives 1 Mar 10:00.
            int nDateStart = PeriodStartDate.Day - 1;
            PeriodStartDate = PeriodStartDate.AddDays(-nDateStart);
        }
        public void SetEndToLastDayOfMonth()
        {
            // Builds a new date from year, month and last day, so any time part is dropped. An end
            // of 10 Feb 2024 becomes 29 Feb 2024 00:00.
            int nDaysInLastMonth = System.DateTime.DaysInMonth(PeriodEndDate.Year, PeriodEndDate.Month);
            PeriodEndDate = new System.DateTime(PeriodEndDate.Year, PeriodEndDate.Month, nDaysInLastMonth);
        }
        public void SetStartToFirstDayOfNextMonth()
        {
            DateTime dtNew;
            // December is handled apart because month 13 would make the DateTime constructor
            // throw. A start of 15 Dec 2023 becomes 1 Jan 2024, and 15 Mar becomes 1 Apr.
            if (PeriodStartDate.Month == 12)
                dtNew = new System.DateTime(PeriodStartDate.Year + 1, 1, 1);
            else
                dtNew = new System.DateTime(PeriodStartDate.Year, PeriodStartDate.Month + 1, 1);
            PeriodStartDate = dtNew;
        }
        /// <summary>
        /// Subtracts each time component from the fields directly, keeping the date part and
        /// bypassing the property setters.
        /// </summary>
        private void ZeroOutDateFractions()
        {
            dtPeriodStartDate = dtPeriodStartDate.AddHours(-dtPeriodStartDate.Hour);
            dtPeriodStartDate = dtPeriodStartDate.AddMinutes(-dtPeriodStartDate.Minute);
            dtPeriodStartDate = dtPeriodStartDate.AddSeconds(-dtPeriodStartDate.Second);
            dtPeriodStartDate = dtPeriodStartDate.AddMilliseconds(-dtPeriodStartDate.Millisecond);
            dtPeriodEndDate = dtPeriodEndDate.AddHours(-dtPeriodEndDate.Hour);
            dtPeriodEndDate = dtPeriodEndDate.AddMinutes(-dtPeriodEndDate.Minute);
            dtPeriodEndDate = dtPeriodEndDate.AddSeconds(-dtPeriodEndDate.Second);
            dtPeriodEndDate = dtPeriodEndDate.AddMilliseconds(-dtPeriodEndDate.Millisecond);
        }

        #endregion methods

        #region DIC specific methods

        /// <summary>
        /// Same flag as HasChanged under a second name, so setting either one affects both.
        /// </summary>
        public bool Changed
        {
            get { return HasChanged; }
            set { HasChanged = value; }
        }
        public bool Pessimistic
        {
            get { return bPessimistic; }
            set { bPessimistic = value; }
        }
        /// <summary>
        /// Save sets this to DateTime.Now before calling SavePeriod, so it changes even when the
        /// save then fails.
        /// </summary>
        public DateTime LastChange
        {
            get { return dtLastChange; }
            set { dtLastChange = value; }
        }
        #endregion
        #region cPeriod_properties
        /// <summary>
        /// Raised with this object as sender, and only from the Schedule setter.
        /// </summary>
        public delegate void DataChanged(object sender);
        public event DataChanged OnDataChanged;

        public string ConnectionBroker
        {
            get
            {
                return this.connectString;
            }
            set
            {
                this.connectString = value;
            }
        }
        public OleDbConnection OleConnection
        {
            get
            {
                return this.oleConnection;
            }
            set
            {
                this.oleConnection = value;
            }
        }
        public OleDbTransaction OleTransaction
        {
            get
            {
                return this.oleTransaction;
            }
            set
            {
                this.oleTransaction = value;
            }
        }
        /// <summary>
        /// Refresh and GetPeriod read by this ID. GetPeriod also overwrites it from the row it
        /// loads.
        /// </summary>
        [BRAROZO.SME.TypedCollection(typeof(cPeriod))]
        [BRAROZO.SME.DisplayPropertyCollection(false)]
        public int PeriodId
        {
            get
            {
                return this.nPeriodId;
            }
            set
            {
                this.nPeriodId = value;
            }
        }
        /// <summary>
        /// CancelEdit restores this value, and cPeriodList.Items searches by it.
        /// </summary>
        [BRAROZO.SME.TypedCollection(typeof(cPeriod))]
        [BRAROZO.SME.DisplayPropertyCollection(false)]
        public int PeriodNo
        {
            get
            {
                return this.nPeriodNo;
            }
            set
            {
                this.nPeriodNo = value;
            }
        }
        /// <summary>
        /// Saved and reloaded with the row. CancelEdit does not restore it.
        /// </summary>
        [BRAROZO.SME.TypedCollection(typeof(cPeriod))]
        [BRAROZO.SME.DisplayPropertyCollection(false)]
        public int PeriodYearID
        {
            get
            {
                return this.nPeriodYearID;
            }
            set
            {
                this.nPeriodYearID = value;
            }
        }
        /// <summary>
        /// Stores the value as given. Only the constructors trim the time part, so a date set here
        /// keeps its time for Duration and the indexer comparisons.
        /// </summary>
        [BRAROZO.SME.TypedCollection(typeof(cPeriod))]
        [BRAROZO.SME.DisplayPropertyCollection(false)]
        public DateTime PeriodStartDate
        {
            get
            {
                return this.dtPeriodStartDate;
            }
            set
            {
                this.dtPeriodStartDate = value;
            }
        }
        /// <summary>
        /// The cPeriodList date indexer matches on this value exactly.
        /// </summary>
        [BRAROZO.SME.TypedCollection(typeof(cPeriod))]
        [BRAROZO.SME.DisplayPropertyCollection(false)]
        public DateTime PeriodEndDate
        {
            get
            {
                return this.dtPeriodEndDate;
            }
            set
            {
                this.dtPeriodEndDate = value;
            }
        }
        /// <summary>
        /// The four ledger flags are always written together by Save and read together by Refresh,
        /// GetPeriod and PopulateDetails.
        /// </summary>
        [BRAROZO.SME.TypedCollection(typeof(cPeriod))]
        [BRAROZO.SME.DisplayPropertyCollection(false)]
        public bool SalesPeriodEnd
        {
            get
            {
                return this.bSalesPeriodEnd;
            }
            set
            {
                this.bSalesPeriodEnd = value;
            }
        }
        [BRAROZO.SME.TypedCollection(typeof(cPeriod))]
        [BRAROZO.SME.DisplayPropertyCollection(false)]
        public bool PurchasePeriodEnd
        {
            get
            {
                return this.bPurchasePeriodEnd;
            }
            set
            {
                this.bPurchasePeriodEnd = value;
            }
        }
        [BRAROZO.SME.TypedCollection(typeof(cPeriod))]
        [BRAROZO.SME.DisplayPropertyCollection(false)]
        public bool NominalPeriodEnd
        {
            get
            {
                return this.bNominalPeriodEnd;
            }
            set
            {
                this.bNominalPeriodEnd = value;
            }
        }
        [BRAROZO.SME.TypedCollection(typeof(cPeriod))]
        [BRAROZO.SME.DisplayPropertyCollection(false)]
        public bool StockPeriodEnd
        {
            get
            {
                return this.bStockPeriodEnd;
            }
            set
            {
                this.bStockPeriodEnd = value;
            }
        }
        /// <summary>
        /// Set only by GetPeriod(DateTime): true when the query returns no row, false when a row
        /// with a non-null ID loads. Save does not send it.
        /// </summary>
        [BRAROZO.SME.TypedCollection(typeof(cPeriod))]
        [BRAROZO.SME.DisplayPropertyCollection(false)]
        public bool NotValidPeriod
        {
            get
            {
                return this.bNotValidPeriod;
            }
            set
            {
                this.bNotValidPeriod = value;
            }
        }
        #endregion cPeriod_properties
        #region IEditableObject Members

        /// <summary>
        /// Keeps the edited values and leaves HasChanged set, so the item is still saved by
        /// cPeriodList.Update.
        /// </summary>
        public void EndEdit()
        {
            this.IsEditing = false;
        }

        /// <summary>
        /// Restores only the period number, end date and four ledger flags from the snapshot. Start
        /// date, ID, year ID and schedule keep their edited values.
        /// </summary>
        public void CancelEdit()
        {
            if (this.IsEditing)
            {
                this.nPeriodNo = oldPeriod.nPeriodNo;
                this.dtPeriodEndDate = oldPeriod.dtPeriodEndDate;
                this.bSalesPeriodEnd = oldPeriod.bSalesPeriodEnd;
                this.bPurchasePeriodEnd = oldPeriod.bPurchasePeriodEnd;
                this.bNominalPeriodEnd = oldPeriod.bNominalPeriodEnd;
                this.bStockPeriodEnd = oldPeriod.bStockPeriodEnd;
                this.IsEditing = false;
                oldPeriod = null;
            }
        }

        public void BeginEdit()
        {
            if (!this.IsEditing)
            {
                // MemberwiseClone copies value fields and shares reference fields, such as the
                // connection, transaction and exception queue, with this object.
                this.oldPeriod = (cPeriod)this.MemberwiseClone();
                this.IsEditing = true;
                // Set on entry to an edit and not cleared by CancelEdit, so a cancelled edit still
                // marks the item as changed.
                this.HasChanged = true;
            }
        }

        #endregion
        #region IObject Members

        /// <summary>
        /// Raised at the end of every Save, after success or after a caught failure.
        /// </summary>
        public virtual event AfterSaveEventHandler AfterSave;
        /// <summary>
        /// Raised before CancelDelete is read, so a handler can set CancelDelete to true to stop
        /// the delete.
        /// </summary>
        public virtual event BeforeDeleteEventHandler BeforeDelete;
        private bool bCancelDelete;
        /// <summary>
        /// Delete never resets this flag. Once it is true, every later Delete returns 0 until it is
        /// set back to false.
        /// </summary>
        public virtual bool CancelDelete
        {
            get
            {
                return bCancelDelete;
            }
            set
            {
                bCancelDelete = value;
            }
        }
        public int Save()
    {
        try
        {
            // Runs before the save, so IsNew is already false if SavePeriod then throws.
            if (IsNew && nPeriodNo != 0) IsNew = false;
            LastChange = DateTime.Now;
            // The value SavePeriod returns replaces nPeriodNo and becomes Save's result. If the
            // call throws, nPeriodNo keeps its earlier value.
            nPeriodNo = QueryLibPeriod.SavePeriod(ConnectionBroker, PeriodId, PeriodNo, PeriodYearID, PeriodStartDate, dtPeriodEndDate, bSalesPeriodEnd, bPurchasePeriodEnd, bNominalPeriodEnd, bStockPeriodEnd);
        }
        catch (System.Exception e)
        {
            // Replaces the exception's Source with a timestamp and a method label before queueing
            // it.
            e.Source = System.DateTime.Now.ToShortDateString() + " " + System.DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Contact.cPeriod.Save()";
            AddMessage(e);
        }
        // AfterSave is raised here after the try block has finished, whether or not it failed.
        if (AfterSave != null)
            AfterSave(this);
        return nPeriodNo;
    }
        /// <summary>
        /// Reloads the fields from the row with this PeriodId. With no row, or a null reader, the
        /// fields keep their values and the current nPeriodNo is returned.
        /// </summary>
        public int Refresh()
        {
            OleDbDataReader myReader;
            bool bRead = false;
            try
            {
                myReader = QueryLibPeriod.SelectPeriod(ConnectionBroker, this.PeriodId, 1);
                if (myReader != null)
                {
                    while (myReader.Read())
                    {
                        // Only the first row is copied. Any further rows are read and ignored.
                        if (!bRead)
                        {
                            // If a parse fails, the fields already assigned keep their new values
                            // and the rest stay as they were. The exception goes to the queue.
                            this.nPeriodNo = int.Parse((myReader)[Resource.PeriodNo].ToString());
                            this.PeriodYearID = int.Parse((myReader)[Resource.PeriodYearID].ToString());
                            this.dtPeriodStartDate = System.DateTime.Parse((myReader)[Resource.PeriodStartDate].ToString());
                            this.dtPeriodEndDate = System.DateTime.Parse((myReader)[Resource.PeriodEndDate].ToString());
                            this.bSalesPeriodEnd = bool.Parse((myReader)[Resource.SalesPeriodEnd].ToString());
                            this.bPurchasePeriodEnd = bool.Parse((myReader)[Resource.PurchasePeriodEnd].ToString());
                            this.bNominalPeriodEnd = bool.Parse((myReader)[Resource.NominalPeriodEnd].ToString());
                            this.bStockPeriodEnd = bool.Parse((myReader)[Resource.StockPeriodEnd].ToString());
                            bRead = true;
                        }
                    }
                }
                // Closes the reader on the normal path. IsClosed keeps a second Close from running
                // on a reader already closed.
                if (myReader != null && !myReader.IsClosed) myReader.Close();
            }
            catch (System.Exception e)
            {
                e.Source = System.DateTime.Now.ToShortDateString() + " " + System.DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Contact.cPeriod.Refresh()";
                AddMessage(e);
            }

            return nPeriodNo;

        }

        /// <summary>
      /// adds an exception to the exception collection
      /// </summary>
      /// <param name="ex"></param>
      public virtual void AddMessage(System.Exception ex)
      {
        // Virtual, so a derived type can change where Save and Refresh failures go.
        exQueue.Add(ex);
      } 
        /// <summary>
        /// Returns -1 after running the delete and 0 when a BeforeDelete handler has set
        /// CancelDelete. Exceptions from DeletePeriod are not caught here.
        /// </summary>
        public int Delete()
        {
            if (BeforeDelete != null)
            {
                BeforeDelete(this);
            }
            if (CancelDelete == false)
            {
                this.nPeriodNo = QueryLibPeriod.DeletePeriod(ConnectionBroker, this.nPeriodNo);
                // Leaves nPeriodNo at 0 after any delete, whatever DeletePeriod returned.
                nPeriodNo = 0;
                return -1;
            }
            else
            {
                return 0;
            }

        }

        #endregion

        /// <summary>
        /// GetFirstPeriodStartDate()
        /// </summary>
        /// <remarks>returns the first periodstartdate in the database</remarks>
        /// <returns></returns>
        public System.DateTime GetFirstPeriodStartDate()
        {
            // function
            OleDbDataReader oDataReader;
            OleDbCommand oCommand = new OleDbCommand();
            oCommand.CommandType = CommandType.StoredProcedure;
            // DateTime.MinValue is the result when there is no reader, no row, or a null start
            // date.
            System.DateTime SelectedDate = System.DateTime.MinValue;
            oCommand.CommandText = BRAROZO.SME.Period.Resource.SelectPeriodsByID;
            // Always queries ID 1 through the broker string, ignoring OleConnection and
            // OleTransaction. The object's own fields are not changed.
            oCommand.Parameters.Add(BRAROZO.SME.Period.Resource.PeriodID, 1);
            oDataReader = dataLayer.ExecuteOLEReader(this.ConnectionBroker, oCommand);
            if (oDataReader != null)
            {
                if (oDataReader.Read())
                {
                    if (oDataReader["PeriodStartDate"] != System.DBNull.Value)
                        SelectedDate = System.DateTime.Parse(oDataReader["PeriodStartDate"].ToString());
                }
            }
            if (oDataReader != null && !oDataReader.IsClosed)
                oDataReader.Close();
            return SelectedDate;
        }
        public System.DateTime GetPeriodEndDate(int period)
        {
            // function
            OleDbDataReader oDataReader;
            OleDbCommand oCommand = new OleDbCommand();
            oCommand.CommandType = CommandType.StoredProcedure;
            // Returns DateTime.MinValue when the reader is null, has no row, or holds a null end
            // date.
            System.DateTime SelectedDate = System.DateTime.MinValue;
            oCommand.CommandText = BRAROZO.SME.Period.Resource.SelectPeriodsByID;
            // Looks up the given ID rather than this object's PeriodId, and returns only the end
            // date.
            oCommand.Parameters.Add(BRAROZO.SME.Period.Resource.PeriodID, period);
            oDataReader = dataLayer.ExecuteOLEReader(this.ConnectionBroker, oCommand);
            if (oDataReader != null)
            {
                if (oDataReader.Read())
                {
                    if (oDataReader["PeriodEndDate"] != System.DBNull.Value)
                        SelectedDate = System.DateTime.Parse(oDataReader["PeriodEndDate"].ToString());
                }
            }
            if (oDataReader != null && !oDataReader.IsClosed)
                oDataReader.Close();
            return SelectedDate;
        }
        public int GetYearEndPeriodID()
        {
            // this function determines the periodid of the period which ends the current year(set in preferences)
            OleDbDataReader oDataReader;
            OleDbCommand oCommand = new OleDbCommand();
            oCommand.CommandType = CommandType.StoredProcedure;
            // Connection and transaction are attached in both cases, but the branch below tests
            // only the transaction.
            oCommand.Connection = this.oleConnection;
            oCommand.Transaction = this.OleTransaction;
            int period = 0;
            oCommand.CommandText = BRAROZO.SME.Period.Resource.YearEndPeriodID;
            // With a transaction, the command runs on the attached connection. Otherwise it goes
            // through the broker string even if a connection is set.
            if (oCommand.Transaction != null)
                oDataReader = dataLayer.ExecuteOLEReader(oCommand);
            else
                oDataReader = dataLayer.ExecuteOLEReader(this.ConnectionBroker, oCommand);
            if (oDataReader != null)
            {
                if (oDataReader.Read())
                {
                    // Returns 0 when no row comes back or the ID is null.
                    if (oDataReader[Resource.PeriodID] != System.DBNull.Value)
                        period = int.Parse(oDataReader[Resource.PeriodID].ToString());
                }
            }
            if (oDataReader != null && !oDataReader.IsClosed)
                oDataReader.Close();
            return period;
        }
        public int GetClosingYearPeriodFrequency()
        {
            // function
            OleDbDataReader oDataReader;
            OleDbCommand oCommand = new OleDbCommand();
            oCommand.CommandType = CommandType.StoredProcedure;
            int Frequency = 0;
            // The procedure takes no parameters. Its PeriodCount column is returned, or 0 when it
            // is missing or null.
            oCommand.CommandText = BRAROZO.SME.Period.Resource.ClosingYearPeriodFrequency;
            oDataReader = dataLayer.ExecuteOLEReader(this.ConnectionBroker, oCommand);
            if (oDataReader != null)
            {
                if (oDataReader.Read())
                {
                    if (oDataReader["PeriodCount"] != System.DBNull.Value)
                        Frequency = int.Parse(oDataReader["PeriodCount"].ToString());
                }
            }
            if (oDataReader != null && !oDataReader.IsClosed)
                oDataReader.Close();
            return Frequency;
        }
        public int GetCurrentPeriodID(PeriodEndLedger Ledger)
        {
            // function
            OleDbDataReader oDataReader;
            OleDbCommand oCommand = new OleDbCommand();
            oCommand.CommandType = CommandType.StoredProcedure;
            int PeriodID = 0;
            // Each ledger value picks its own stored procedure. These are the same four
            // GetPeriodToEnd uses, and the ID comes back the same way.
            if (Ledger == PeriodEndLedger.Sales) oCommand.CommandText = BRAROZO.SME.Period.Resource.GetSalesPeriodToEnd;
            if (Ledger == PeriodEndLedger.Purchase) oCommand.CommandText = BRAROZO.SME.Period.Resource.GetPurchasePeriodToEnd;
            if (Ledger == PeriodEndLedger.Nominal) oCommand.CommandText = BRAROZO.SME.Period.Resource.GetNominalPeriodToEnd;
            if (Ledger == PeriodEndLedger.Stock) oCommand.CommandText = BRAROZO.SME.Period.Resource.GetStockPeriodToEnd;
            oDataReader = dataLayer.ExecuteOLEReader(this.ConnectionBroker, oCommand);
            if (oDataReader != null)
            {
                if (oDataReader.Read())
                {
                    if (oDataReader[Resource.PeriodID] != System.DBNull.Value)
                        PeriodID = int.Parse(oDataReader[Resource.PeriodID].ToString());
                }
            }
            if (oDataReader != null && !oDataReader.IsClosed)
                oDataReader.Close();
            // 0 means the reader, the row or the ID value was absent.
            return PeriodID;
        }
        public int GetPeriodToEnd(PeriodEndLedger Ledger)
        {
            // function
            OleDbDataReader oDataReader;
            OleDbCommand oCommand = new OleDbCommand();
            oCommand.CommandType = CommandType.StoredProcedure;
            int PeriodID = 0;
            // Uses the same ledger-to-procedure choice as GetCurrentPeriodID.
            if (Ledger == PeriodEndLedger.Sales) oCommand.CommandText = BRAROZO.SME.Period.Resource.GetSalesPeriodToEnd;
            if (Ledger == PeriodEndLedger.Purchase) oCommand.CommandText = BRAROZO.SME.Period.Resource.GetPurchasePeriodToEnd;
            if (Ledger == PeriodEndLedger.Nominal) oCommand.CommandText = BRAROZO.SME.Period.Resource.GetNominalPeriodToEnd;
            if (Ledger == PeriodEndLedger.Stock) oCommand.CommandText = BRAROZO.SME.Period.Resource.GetStockPeriodToEnd;
            oDataReader = dataLayer.ExecuteOLEReader(this.ConnectionBroker, oCommand);
            if (oDataReader != null)
            {
                if (oDataReader.Read())
                {
                    if (oDataReader[Resource.PeriodID] != System.DBNull.Value)
                        PeriodID = int.Parse(oDataReader[Resource.PeriodID].ToString());
                }
            }
            if (oDataReader != null && !oDataReader.IsClosed)
                oDataReader.Close();
            return PeriodID;
        }
        /// <summary>
        /// Loads into this object the period whose range holds the given date.
        /// </summary>
        public void GetPeriod(DateTime pdtDate)
        {
            // This function populates the myself object with details of the period containing the date passed.
            OleDbDataReader oDataReader;
            OleDbCommand oCommand = new OleDbCommand();
            oCommand.CommandType = CommandType.StoredProcedure;
            oCommand.Connection = this.OleConnection;
            oCommand.Transaction = this.OleTransaction;
            oCommand.CommandText = BRAROZO.SME.Period.Resource.GetPeriodByDate;
            // The date is sent as a short date string in the current culture's format, not as a
            // DateTime value.
            oCommand.Parameters.Add(BRAROZO.SME.Period.Resource.paramDate, pdtDate.ToShortDateString());
            // Uses the own connection whenever one is set, with the transaction attached, and
            // otherwise the broker string.
            if (oCommand.Connection != null)
                oDataReader = dataLayer.ExecuteOLEReader(oCommand);
            else
                oDataReader = dataLayer.ExecuteOLEReader(this.ConnectionBroker, oCommand);
            if (oDataReader != null)
            {
                if (oDataReader.Read())
                {
                    // A row with a null ID leaves every field unchanged, including NotValidPeriod.
                    if (oDataReader[Resource.PeriodID] != System.DBNull.Value)
                    {
                        this.PeriodId = (int.Parse(oDataReader[Resource.PeriodID].ToString()));
                        this.PeriodNo = ((int.Parse(oDataReader[Resource.PeriodNo].ToString())));
                        this.PeriodYearID = ((int.Parse(oDataReader[Resource.PeriodYearID].ToString())));
                        this.PeriodStartDate = ((System.DateTime.Parse(oDataReader[Resource.PeriodStartDate].ToString())));
                        this.PeriodEndDate = ((System.DateTime.Parse(oDataReader[Resource.PeriodEndDate].ToString())));
                        this.SalesPeriodEnd = ((bool.Parse(oDataReader[Resource.SalesPeriodEnd].ToString())));
                        this.PurchasePeriodEnd = ((bool.Parse(oDataReader[Resource.PurchasePeriodEnd].ToString())));
                        this.NominalPeriodEnd = ((bool.Parse(oDataReader[Resource.NominalPeriodEnd].ToString())));
                        this.StockPeriodEnd = ((bool.Parse(oDataReader[Resource.StockPeriodEnd].ToString())));
                        this.NotValidPeriod = false;
                    }
                }
                else
                {
                    // Only an empty result marks the period invalid. A null reader leaves
                    // NotValidPeriod as it was.
                    this.NotValidPeriod = true;
                }
            }
            if (oDataReader != null && !oDataReader.IsClosed)
                oDataReader.Close();
        }
        /// <summary>
        /// Same loading as GetPeriod(DateTime), but by ID, and NotValidPeriod is never touched.
        /// </summary>
        public void GetPeriod(int nPeriodID)
        {
            // This function populates the myself object with details of the period with the ID passed.
            OleDbDataReader oDataReader;
            OleDbCommand oCommand = new OleDbCommand();
            oCommand.CommandType = CommandType.StoredProcedure;
            oCommand.Connection = this.OleConnection;
            oCommand.Transaction = this.OleTransaction;
            oCommand.CommandText = BRAROZO.SME.Period.Resource.SelectPeriodByID;
            oCommand.Parameters.Add(BRAROZO.SME.Period.Resource.paramPeriodID, nPeriodID);
            if (oCommand.Connection != null)
                oDataReader = dataLayer.ExecuteOLEReader(oCommand);
            else
                oDataReader = dataLayer.ExecuteOLEReader(this.ConnectionBroker, oCommand);
            if (oDataReader != null)
            {
                if (oDataReader.Read())
                {
                    // With no row or a null ID, the object keeps its previous values and gives no
                    // sign that nothing loaded.
                    if (oDataReader[Resource.PeriodID] != System.DBNull.Value)
                    {
                        this.PeriodId = (int.Parse(oDataReader[Resource.PeriodID].ToString()));
                        this.PeriodNo = ((int.Parse(oDataReader[Resource.PeriodNo].ToString())));
                        this.PeriodYearID = ((int.Parse(oDataReader[Resource.PeriodYearID].ToString())));
                        this.PeriodStartDate = ((System.DateTime.Parse(oDataReader[Resource.PeriodStartDate].ToString())));
                        this.PeriodEndDate = ((System.DateTime.Parse(oDataReader[Resource.PeriodEndDate].ToString())));
                        this.SalesPeriodEnd = ((bool.Parse(oDataReader[Resource.SalesPeriodEnd].ToString())));
                        this.PurchasePeriodEnd = ((bool.Parse(oDataReader[Resource.PurchasePeriodEnd].ToString())));
                        this.NominalPeriodEnd = ((bool.Parse(oDataReader[Resource.NominalPeriodEnd].ToString())));
                        this.StockPeriodEnd = ((bool.Parse(oDataReader[Resource.StockPeriodEnd].ToString())));
                    }
                }
            }
            if (oDataReader != null && !oDataReader.IsClosed)
                oDataReader.Close();
        }
        /// <summary>
        /// Sales and Purchase run UpdateTransactionPeriods and then AgeBalances. Stock runs only
        /// UpdateTransactionPeriods. Nominal runs nothing and so returns false.
        /// </summary>
        public bool EndPeriod(PeriodEndLedger Ledger, bool bYearEnd)
        {
            // function
            int result = 0;

            if (Ledger == PeriodEndLedger.Sales | Ledger == PeriodEndLedger.Purchase)
                result = QueryLibPeriod.UpdateTransactionPeriods(this.ConnectionBroker, Ledger, this.PeriodId, this.PeriodStartDate, this.PeriodEndDate, bYearEnd);
            // For Sales and Purchase this overwrites the first call's result, so the return value
            // reflects AgeBalances alone.
            if (Ledger == PeriodEndLedger.Purchase | Ledger == PeriodEndLedger.Sales)
                result = BRAROZO.SME.Period.QueryLibPeriod.AgeBalances(this.ConnectionBroker, Ledger, this.PeriodId, bYearEnd);
            if (Ledger == PeriodEndLedger.Stock)
                result = BRAROZO.SME.Period.QueryLibPeriod.UpdateTransactionPeriods(this.ConnectionBroker, Ledger, this.PeriodId, this.PeriodStartDate, this.PeriodEndDate, bYearEnd);
            // True only when the last query run returned -1.
            return (result == -1);
        }

    }
    #endregion cPeriod    
    #region cPeriodCollection
    /// <summary>
    /// Binding list of cPeriod items that tracks the item last picked by its lookups.
    /// </summary>
    public class cPeriodList : BRAROZO.SME.cSMEBindingList
    {
        /// <summary>
        /// Set by the int indexer, Items and the date indexer when they find an item. Read by
        /// Instance.
        /// </summary>
        private cPeriod currentInstance;
        /// <summary>
        /// Recorded by PopulateDetails and given to items whose broker string is empty when Update
        /// saves them.
        /// </summary>
        private string connectString = "";
        public cPeriodList()
            : base(typeof(cPeriod))
        {
        }
        public void Populate(string connectBroker)
        {
            OleDbDataAdapter objAdapter;
            // Loads every period through an adapter with no filter.
            objAdapter = QueryLibPeriod.SelectPeriod(connectBroker);
            if (objAdapter != null)
                PopulateDetails(connectBroker, objAdapter);

        }
        public void Populate(string connectBroker, int nPeriodYearID)
        {
            OleDbDataReader objReader;
            // Reads the periods for the given year ID.
            objReader = QueryLibPeriod.SelectPeriod(connectBroker, nPeriodYearID, 2);
            if (objReader != null)
                PopulateDetails(connectBroker, objReader);
            // PopulateDetails closes the reader on success, so IsClosed keeps this Close from
            // repeating. It still closes the reader after an error.
            if (objReader != null && !objReader.IsClosed)
                objReader.Close();

        }
        public void Populate(string connectBroker, System.DateTime pdtPeriodEndDate)
        {
            OleDbDataAdapter objAdapter;
            objAdapter = QueryLibPeriod.SelectPeriod(connectBroker);
            if (objAdapter != null)
                PopulateDetails(connectBroker, objAdapter);

        }
        /// <summary>
        /// Fills a DataTable and then rebuilds the list from it. Items built here keep IsNew true
        /// and HasChanged false, so Update skips them until they are edited.
        /// </summary>
        private void PopulateDetails(string connectBroker, OleDbDataAdapter objAdapter)
        {
            cPeriod dataItem = new cPeriod(connectBroker);
            connectString = connectBroker;
            int CurrentAssignedPeriodNo = 0;
            DataTable dataTable = new DataTable();
            objAdapter.Fill(dataTable);

            // Runs after Fill, so if Fill throws, the old items stay in the list.
            this.Clear();
            // loop through the DataRows to populate the custom collection
            foreach (DataRow dataRow in dataTable.Rows)
            {
                // create a new custom DataItem object
                try
                {
                    dataItem = new cPeriod(connectBroker);
                    dataItem.PeriodNo = int.Parse(dataRow[Resource.PeriodNo].ToString());
                    dataItem.PeriodId = int.Parse(dataRow[Resource.PeriodID].ToString());
                    dataItem.PeriodNo = int.Parse(dataRow[Resource.PeriodNo].ToString());
                    dataItem.PeriodStartDate = System.DateTime.Parse((dataRow[Resource.PeriodStartDate].ToString()));
                    dataItem.PeriodEndDate = System.DateTime.Parse((dataRow[Resource.PeriodEndDate].ToString()));
                    dataItem.PeriodYearID = int.Parse(dataRow[Resource.PeriodYearID].ToString());
                    dataItem.SalesPeriodEnd = bool.Parse(dataRow[Resource.SalesPeriodEnd].ToString());
                    dataItem.PurchasePeriodEnd = bool.Parse(dataRow[Resource.PurchasePeriodEnd].ToString());
                    dataItem.NominalPeriodEnd = bool.Parse(dataRow[Resource.NominalPeriodEnd].ToString());
                    dataItem.StockPeriodEnd = bool.Parse(dataRow[Resource.StockPeriodEnd].ToString());
                    CurrentAssignedPeriodNo = dataItem.PeriodNo;
                }
                catch (System.Exception e)
                {
                    System.Console.Write(e.Message);
                    // The first row that fails to parse ends the load. Rows added before it stay
                    // in the list and the rest are dropped.
                    return;
                }

                if (dataItem != null)
                    this.Add(dataItem);
            }
        }

        /// <summary>
        /// Reads rows until Read returns false, adding one new cPeriod per row.
        /// </summary>
        private void PopulateDetails(string connectBroker, OleDbDataReader objReader)
        {
            // method
            cPeriod dataItem = new cPeriod(connectBroker);
            connectString = connectBroker;
            bool finished = false;

            try
            {
                // Clears inside the try block, so even a failure on the first row leaves the list
                // empty.
                this.Clear();
                do
                {
                    if (objReader != null)
                        if (objReader.Read())
                        {
                            dataItem = new cPeriod(connectBroker);
                            dataItem.PeriodId = int.Parse(objReader[Resource.PeriodID].ToString());
                            dataItem.PeriodNo = ((int.Parse(objReader[Resource.PeriodNo].ToString())));
                            dataItem.PeriodStartDate = ((System.DateTime.Parse(objReader[Resource.PeriodStartDate].ToString())));
                            dataItem.PeriodEndDate = ((System.DateTime.Parse(objReader[Resource.PeriodEndDate].ToString())));
                            dataItem.PeriodYearID = ((int.Parse(objReader[Resource.PeriodYearID].ToString())));
                            dataItem.SalesPeriodEnd = ((bool.Parse(objReader[Resource.SalesPeriodEnd].ToString())));
                            dataItem.PurchasePeriodEnd = ((bool.Parse(objReader[Resource.PurchasePeriodEnd].ToString())));
                            dataItem.NominalPeriodEnd = ((bool.Parse(objReader[Resource.NominalPeriodEnd].ToString())));
                            dataItem.StockPeriodEnd = ((bool.Parse(objReader[Resource.StockPeriodEnd].ToString())));
                            this.Add(dataItem);
                        }
                        else finished = true;
                } while (!finished);
                // Reached only when every row parsed. After an error, the caller's own Close check
                // handles the reader.
                if (objReader != null && !objReader.IsClosed)
                    objReader.Close();


            }
            catch (System.Exception e)
            {
                // The message goes to the console only. Items added before the failure stay in the
                // list.
                System.Console.Write(e.Message);
            }

        }

        #region DIC methods and properties
        // typed accessor returning cPeriod based on its index within the collection
        public new cPeriod this[int index]
        {
            get
            {
                // Reads go through the IList view, and each one records the item as the current
                // instance.
                this.currentInstance = (cPeriod)((IList)this)[index];
                return (cPeriod)((IList)this)[index];
            }
            set
            {
                ((IList)this)[index] = value;
                // After a set, the current instance is the item just stored.
                this.currentInstance = (cPeriod)((IList)this)[index];
            }
        }
        public cPeriod Items(int PeriodNo)
        {
            // Linear search that returns the first item with this PeriodNo. With no match it
            // returns null and leaves currentInstance unchanged.
            for (int i = 0; i < this.Count; i++)
                if (this[i].PeriodNo == PeriodNo)
                {
                    this.currentInstance = this[i];
                    return this[i];
                }
            return null;
        }

        // typed accessor returning Component based on its key field
        public cPeriod this[System.DateTime PeriodEndDate]
        {
            get
            {
                // Exact DateTime equality, so a stored end date with a time part does not match a
                // midnight key.
                for (int i = 0; i < this.Count; i++)
                    if (this[i].PeriodEndDate == PeriodEndDate)
                    {
                        this.currentInstance = this[i];
                        return this[i];
                    }
                return null;
            }
            // no set property for this accessor. Use the Add method of the base BindingList to add a derived business object
        }

        // method that traverses the collection and saves each object that has been changed stored within the collection
        public override void Update()
        {
            // Saves only items with HasChanged set. Save does not clear the flag, so such items
            // are saved again on each later Update.
            for (int i = 0; i < this.Count; i++)
                if (this[i].HasChanged)
                {
                    // Only an empty string is replaced with the list's connection string. A null
                    // broker string is left as it is.
                    if (this[i].ConnectionBroker == "")
                        this[i].ConnectionBroker = connectString;
                    this[i].Save();
                }
        }


        // gets/sets the current instance - the item in the collection marked as indicated by the collections 
        // internal pointer
        public cPeriod Instance
        {
            get
            {
                // With nothing picked yet, creates a fresh cPeriod with the list's connection
                // string. That object is not added to the list.
                if (this.currentInstance == null)
                    this.currentInstance = new cPeriod(this.connectString);

                return this.currentInstance;
            }
            set
            {
                this.currentInstance = value;
            }
        }
        #endregion DIC methods and properties
    }
    #endregion cPeriodCollection
}
