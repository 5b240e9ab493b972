using System;
using PlanningLive.Business.View;
using SELDEVEX;

namespace PlanningLive.Models
{
    /// <summary>
    /// Model of the debug-only Manage/Test page: a Resource row to save, the message of the last
    /// save, and a query whose columns are turned into view class code.
    /// </summary>
    public class TestModelView
    {
        public ResourceView ResourceView { get; set; } = new ResourceView();
        public MessageViewer messageViewer { get; set; }
        public String SQLQuery { get; set; }
        public String DataViewClassCode { get; set; }
    }
}
