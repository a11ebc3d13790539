/*
 * xUnit tests that build a new dictionary and empty data files in a temporary folder by running
 * btload on btrieve.def. They then insert records, read them back by key with Record and filter
 * them with Extended. Every test makes its own dictionary, so no files are shared between tests.
 * The helpers open a table on a chosen index and insert name and value pairs, and each asserts a
 * status of 0.
 */
using System;
using System.Diagnostics;
using System.IO;
using BtLib;
using Xunit;
using Record = BtLib.Record;

public class RecordTests
{
    // A fresh dictionary and empty data files, made by the loader from db/btrieve.def.
    static Ddf MakeDictionary()
    {
        string bin = AppDomain.CurrentDomain.BaseDirectory;
        // The GUID makes each test's directory unique, so runs cannot collide.
        string dir = Path.Combine(Path.GetTempPath(), "btlib-" + Guid.NewGuid().ToString("N"));
        var start = new ProcessStartInfo(Path.Combine(bin, "btload"), $"\"{Path.Combine(bin, "btrieve.def")}\" \"{dir}\"") { UseShellExecute = false };
        using (Process p = Process.Start(start))
        {
            // The loader must finish before its exit code can be checked; a nonzero code fails the
            // test before any Ddf is built.
            p.WaitForExit();
            Assert.Equal(0, p.ExitCode);
        }
        return new Ddf(dir);
    }

    static Record Open(Ddf ddf, string table, string index)
    {
        Record rec = ddf.GetRecord(table);
        Assert.Equal(0, rec.Open());
        // Read and Write look up the key number from Index on every call; null means key 0.
        rec.Index = index;
        return rec;
    }

    static void Insert(Record rec, params string[] fieldsAndValues)
    {
        // Fields that are not named keep whatever the buffer already holds, from GetRecord's
        // blanks or an earlier call.
        for (int i = 0; i < fieldsAndValues.Length; i += 2)
            rec[fieldsAndValues[i]] = fieldsAndValues[i + 1];
        Assert.Equal(0, rec.Write(Operation.Insert));
    }

    [Fact]
    public void InsertedRecordIsReadByGetEqualAndByExtendedRead()
    {
        Ddf ddf = MakeDictionary();
        Record rec = Open(ddf, "HTCTRL", null);
        Insert(rec, "HTNumber", "HT01", "Country", "001", "EmplCode", "100001");
        Insert(rec, "HTNumber", "HT02", "Country", "002", "EmplCode", "100002");
        Insert(rec, "HTNumber", "HT03", "Country", "001", "EmplCode", "100003");
        rec.Close();

        // GetRecord gives a fresh, blank buffer, so ExeName, never written, reads back as "" once
        // its trailing spaces are trimmed.
        rec = Open(ddf, "HTCTRL", "HTCTRLKEY00");
        rec["HTNumber"] = "HT02";
        Assert.Equal(0, rec.Read(Operation.GetEqual));
        Assert.Equal("100002", rec["EmplCode"]);
        Assert.Equal("", rec["ExeName"]);

        // As 005's fGetData: GetFirst, then one extended read with the condition.
        Extended ext = rec.GetExtended();
        ext.SearchCond = "@Country = 001 & @HTNumber = HT03";
        ext.MaxRecords = 32767;
        ext.SkipRecords = 32767;
        ext.AddField("HTNumber");
        ext.AddField("EmplCode");
        Assert.Equal(0, rec.Read(Operation.GetFirst));
        // Status 9 shows the scan reached the end of the file. Only HT03 matches both Country 001
        // and HTNumber HT03.
        Assert.Equal(9, ext.Read(Operation.GetNextExtended));
        Assert.Equal(1, ext.ResultCount);
        Assert.Equal("HT03", ext["HTNumber"]);
        Assert.Equal("100003", ext["EmplCode"]);
        rec.Close();
    }

    [Fact]
    public void ExtendedReadReturnsEveryMatchInKeyOrder()
    {
        Ddf ddf = MakeDictionary();
        Record rec = Open(ddf, "HTCTRL", "HTCTRLKEY00");
        Insert(rec, "HTNumber", "HT03", "Country", "001");
        Insert(rec, "HTNumber", "HT01", "Country", "001");
        Insert(rec, "HTNumber", "HT02", "Country", "002");
        Extended ext = rec.GetExtended();
        // A quoted value works like the bare one. The results come back in key order, HT01 and
        // then HT03, even though HT03 was inserted first.
        ext.SearchCond = "@Country = '001'";
        ext.AddField("HTNumber");
        Assert.Equal(0, rec.Read(Operation.GetFirst));
        Assert.Equal(9, ext.Read(Operation.GetNextExtended));
        Assert.Equal(2, ext.ResultCount);
        Assert.Equal("HT01", ext["HTNumber"]);
        Assert.True(ext.MoveNext());
        Assert.Equal("HT03", ext["HTNumber"]);
        Assert.False(ext.MoveNext());
        ext.MoveLast();
        Assert.Equal("HT03", ext["HTNumber"]);
        // With no match, ResultCount is 0 and both MoveFirst and MoveLast report false.
        ext.SearchCond = "@Country = '003'";
        Assert.Equal(0, rec.Read(Operation.GetFirst));
        Assert.Equal(9, ext.Read(Operation.GetNextExtended));
        Assert.Equal(0, ext.ResultCount);
        Assert.False(ext.MoveFirst());
        Assert.False(ext.MoveLast());
        // The unknown field in the condition makes the filter builder throw before any engine
        // call.
        Assert.Throws<BtLib.Exception>(() => { ext.SearchCond = "@Nothing = 1"; ext.Read(Operation.GetNextExtended); });
    }

    [Fact]
    public void GetGreaterOrEqualOnBlankTailThenGetNextWalksTheKey()
    {
        Ddf ddf = MakeDictionary();
        Record rec = Open(ddf, "STOCK", "STOCKKEY01");
        Insert(rec, "Bhk", "ABC", "Location", "L0002", "Itemid", "P", "ItemCode", "X1", "SerialNo", "000002");
        Insert(rec, "Bhk", "ABC", "Location", "L0001", "Itemid", "P", "ItemCode", "X1", "SerialNo", "000001");
        Insert(rec, "Bhk", "ABC", "Location", "L0001", "Itemid", "P", "ItemCode", "X1", "SerialNo", "000003");
        // The buffer still holds the last insert. Blanking SerialNo with spaces, which sort below
        // digits, makes GetGreaterOrEqual land on L0001's lowest serial, 000001.
        rec["Location"] = "L0001";
        rec["Qty"] = "";
        rec["SerialNo"] = "";
        Assert.Equal(0, rec.Read(Operation.GetGreaterOrEqual));
        Assert.Equal("000001", rec["SerialNo"]);
        Assert.Equal(0, rec.Read(Operation.GetNext));
        Assert.Equal("000003", rec["SerialNo"]);
        Assert.Equal(0, rec.Read(Operation.GetNext));
        Assert.Equal("L0002", rec["Location"]);
        Assert.Equal(9, rec.Read(Operation.GetNext));
    }

    [Fact]
    public void UnknownNamesThrowTheirErrors()
    {
        Ddf ddf = MakeDictionary();
        Assert.Equal(BtLib.Exception.Errors.InvalidTableName, Assert.Throws<BtLib.Exception>(() => ddf.GetRecord("NOTABLE")).ErrorCode);
        Record rec = Open(ddf, "RL2RL", "RL2RLKEY05");
        Assert.Equal(BtLib.Exception.Errors.InvalidFieldName, Assert.Throws<BtLib.Exception>(() => rec["Nothing"] = "1").ErrorCode);
        // "ABCD" is too long for Bhk, so the setter throws StringConversion instead of truncating.
        Assert.Equal(BtLib.Exception.Errors.StringConversion, Assert.Throws<BtLib.Exception>(() => rec["Bhk"] = "ABCD").ErrorCode);
        Assert.Equal(BtLib.Exception.Errors.InvalidKey, Assert.Throws<BtLib.Exception>(() => rec.Read(Operation.GetFirst)).ErrorCode);
    }
}
