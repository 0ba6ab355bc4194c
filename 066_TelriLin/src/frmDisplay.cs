/*
 * Declares the delegate signature used to pass display text.
 */
using System;
using System.Windows.Forms;

public delegate void dgDisplay(String Txt);
