/*
 * Gathers the tab models of the dashboard section editor under one section ID. Initialise loads
 * only the detail tab; the chart, column and conditional formatting tabs stay null until they are
 * assigned elsewhere. SaveData saves the detail tab and, when present, the chart tab, and reports
 * the outcome as a MessageViewer.
 */
using System;
using System.Web;
using System.Web.Mvc;

namespace SELDEVEX
{
    public class DashboardSectionEdit
    {
        public int DashboardSectionID { get; set; }
        public DashboardSectionEditTabDetail DashboardSectionEditTabDetail { get; set; }
        public DashboardSectionEditTabChart DashboardSectionEditTabChart { get; set; }
        public DashboardSectionEditTabColumn DashboardSectionEditTabColumn { get; set; }
        public DashboardSectionEditTabConditionalFormatting DashboardSectionEditTabConditionalFormatting { get; set; }

        public void Initialise(int DashboardSectionID)
        {
            
            this.DashboardSectionID = DashboardSectionID;
            LoadDetailTab();
        }
        public void LoadDetailTab()
        {
            this.DashboardSectionEditTabDetail = new DashboardSectionEditTabDetail();
            this.DashboardSectionEditTabDetail.Initialise(this.DashboardSectionID);
        }
        public MessageViewer SaveData()
        {
            MessageViewer MessageViewer = new MessageViewer();
            try
            {
               // A null detail tab or a failed save throws here and is turned into a danger
               // message. If the chart save fails afterwards, the detail save has already been
               // made.
               this.DashboardSectionEditTabDetail.SaveData();
               if (this.DashboardSectionEditTabChart != null)
               {
                    this.DashboardSectionEditTabChart.SaveData();
                }
                MessageViewer.MessageType = MessageViewer.messageType.success;
                MessageViewer.MessageText = "The Dashboard Section was saved successfully.";
            }
            catch (Exception ex)
            {
                MessageViewer.MessageType = MessageViewer.messageType.danger;
                MessageViewer.MessageText = "The Dashboard Section was not saved successfully: " + ex.Message;
            }
            return MessageViewer;
        }



    }
}
