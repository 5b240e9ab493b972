/*
 * Holds one data point of visitor figures: a value, a date, a channel, and conversion and user
 * counts.
 */
using System;
using System.Web;

namespace BrileDor.Models
{
    public class VisitorConversionViewModel
    {
        public int Value { get; set; }
        public DateTime Date { get; set; }
        public string Channel { get; set; }
        public int Conversion { get; set; }
        public int Users { get; set; }

    }
}
