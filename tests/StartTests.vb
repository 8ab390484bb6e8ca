''' <summary>
''' Starts Form1 through Harness on a database holding a leftover compacted copy and an 800 ceiling
''' rule for 100001, then checks that settings, the rule list and the account title were loaded, the
''' clock offset sjc lies within ±2, the timer started, and exactly one message mentions 5秒.
''' </summary>
Public Class StartTests
    <Fact>
    Sub Start_reads_settings_rules_accounts_and_site_clock()
        ' A compacted copy left by an earlier start makes the compaction fail: the database stays.
        Using h As New Harness(sql:={"vacuum into '" & Path.Combine(Application.StartupPath, "dbd.mdbNew") & "'",
                                     "insert into zgcj (gjc,zgcj,rq) values ('100001',800,julianday('now'))"})
            Assert.True(h.F.CheckBox3.Checked)
            Assert.False(h.F.CheckBox1.Checked)
            Assert.Equal(0, h.F.ComboBox2.SelectedIndex)
            Assert.Equal("100001", h.F.ListView6.Items(0).Text)
            Assert.Equal("800", h.F.ListView6.Items(0).SubItems(1).Text)
            Assert.Contains("<1>jd_tester01(金牌会员)", h.F.Text)
            Assert.InRange(CLng(h.Field("sjc")), -2, 2)
            Assert.True(h.TimerStarted)
            Assert.Contains("5秒", h.Boxes.Single())
        End Using
    End Sub
End Class
