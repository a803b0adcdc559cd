Stand-in for the box server validate.aspx licence check: it always answers that no licence is available
RESULT=300
