' Holds one frame of state for a clsStepper walk: the starting topic, the state-machine step to
' take after the current one, two general counters and an optional clsIntLists. The constructor
' zeroes every field and then stores the given topic and step, leaving SubLists as Nothing until a
' caller assigns one through its property. Destroy resets the same fields and also calls Destroy
' on any SubLists it holds before dropping it, so a list assigned here is torn down together with
' the item.
Option Strict On
Option Explicit On

imports mm=Elnerex.MindManager.Interop

Friend Class clsSetData
REM ------------------------------------------------------------------------------
REM Member vars
REM ------------------------------------------------------------------------------
Private e__NextStep As clsStepper.enumStepperStateMachine
Private m__Topic As mm.Topic
Private i__Counter1 As Int32
Private i__Counter2 As Int32
Private o__SubLists As clsIntLists

REM ------------------------------------------------------------------------------
Friend Sub Destroy()
  REM destruct item
  REM ordinary variables
  e__NextStep = clsStepper.enumStepperStateMachine.ssm_0_None
  m__Topic = Nothing
  i__Counter1 = 0
  i__Counter2 = 0
  REM objects
  If o__SubLists IsNot Nothing Then
    ' The list's own Destroy runs before the reference is released, so its contents are cleared
    ' here rather than left to whoever assigned it.
    o__SubLists.Destroy()
    o__SubLists = Nothing
  End If
End Sub

REM ------------------------------------------------------------------------------
REM constuct item
Friend Sub New(ByVal m_Topic As mm.Topic, _
  ByVal e_NextStep As clsStepper.enumStepperStateMachine)
  REM ordinary variables
  e__NextStep = clsStepper.enumStepperStateMachine.ssm_0_None
  m__Topic = Nothing
  i__Counter1 = 0
  i__Counter2 = 0
  REM objects
  o__SubLists = Nothing
  m__Topic = m_Topic
  e__NextStep = e_NextStep
End Sub

REM ------------------------------------------------------------------------------
REM possible next step POST current step 
Friend Property NextStep() As clsStepper.enumStepperStateMachine
  Get
    NextStep = e__NextStep
  End Get
  Set(ByVal e_NextStep As clsStepper.enumStepperStateMachine)
    e__NextStep = e_NextStep
  End Set
End Property

REM ------------------------------------------------------------------------------
REM starting topic
Friend Property Topic() As mm.Topic
  Get
    Topic = m__Topic
  End Get
  Set(ByVal m_Topic As mm.Topic)
    m__Topic = m_Topic 
  End Set
End Property

REM ------------------------------------------------------------------------------
Friend Property Counter1() As Int32
  Get
    Counter1 = i__Counter1
  End Get
  Set(ByVal i_Temp As Int32)
    i__Counter1 = i_Temp 
  End Set
End Property

REM ------------------------------------------------------------------------------
Friend Property Counter2() As Int32
  Get
    Counter2 = i__Counter2 
  End Get
  Set(ByVal i_Temp As Int32)
    i__Counter2 = i_Temp 
  End Set
End Property

REM ------------------------------------------------------------------------------
Friend Property SubLists() As clsIntLists
  Get
    SubLists = o__SubLists 
  End Get
  Set(ByVal o_SubLists As clsIntLists)
    o__SubLists = o_SubLists 
  End Set
End Property
   
REM ------------------------------------------------------------------------------
REM dump out contents of object
Friend Function Dump( _
  ByVal s_Prefix As String, _
  ByVal b_Extended As Boolean) _
    As String
    ' f_Format fills %1%..%5% in order from the arguments given below: the topic text, the two
    ' counters, the SubLists state and the empty s_Counter2.
    Dim s_Template0 As String = ".Topic=%1% .Counter1=%2%" _
      & " .Counter2=%3% .SubLists=%4% %5%"
    Dim s_Set As String = "%n%%1%%2%%n%%1%%3%%n%%1%%4%"
    Dim s_Topic As String
    Dim s_SubLists As String
    Dim s_Counter2 As String
    s_Topic = ""
    s_SubLists = ""
    s_Counter2 = ""
    If m__Topic Is Nothing Then
      s_Topic = "Nothing"
    Else
      ' Text is read only when a topic is set, since reading a member of Nothing would throw.
      s_Topic = f_Quote(m__Topic.Text,"")
    End If
    ' s_SubLists carries whether SubLists is set and fills %4%. s_Counter2 stays empty and fills
    ' %5%.
    s_SubLists = CStr(IIf(o__SubLists Is Nothing, "Nothing", "Object"))
    ' For an item with no topic, Counter1 2, Counter2 0 and no SubLists, the result is the prefix
    ' followed by .Topic=Nothing .Counter1=2 .Counter2=0 .SubLists=Nothing and a trailing space.
    Dump = s_Prefix _
      & f_Format(s_Template0, s_Topic, i__Counter1.ToString, _
        i__Counter2.ToString, _
        s_SubLists, s_Counter2, "%6%", "%7%", "%8%", "%9%")
      
End Function

End Class
